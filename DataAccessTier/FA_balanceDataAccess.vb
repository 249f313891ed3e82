''' <summary>
''' Runs the procedures of FA_balance.
''' </summary>
Public Class FA_balanceDataAccess
    Private Const TABLE As String = "FA_balance"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As FA_balanceEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
