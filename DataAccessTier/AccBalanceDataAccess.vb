''' <summary>
''' Runs the procedures of AccBalance.
''' </summary>
Public Class AccBalanceDataAccess
    Private Const TABLE As String = "AccBalance"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As AccBalanceEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
