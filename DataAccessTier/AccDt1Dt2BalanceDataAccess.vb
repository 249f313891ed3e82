''' <summary>
''' Runs the procedures of AccDt1Dt2Balance.
''' </summary>
Public Class AccDt1Dt2BalanceDataAccess
    Private Const TABLE As String = "AccDt1Dt2Balance"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As AccDt1Dt2BalanceEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
