''' <summary>
''' Runs the procedures of RecoverVoucherDeleted.
''' </summary>
Public Class RecoverVoucherDeletedDataAccess
    Private Const TABLE As String = "RecoverVoucherDeleted"

    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
