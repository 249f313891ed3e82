''' <summary>
''' Runs the procedures of AccDt1Balance.
''' </summary>
Public Class AccDt1BalanceDataAccess
    Private Const TABLE As String = "AccDt1Balance"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As AccDt1BalanceEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
