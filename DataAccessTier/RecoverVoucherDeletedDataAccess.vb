''' <summary>
''' Runs the procedures of RecoverVoucherDeleted; the Bus passes whole procedure names.
''' </summary>
Public Class RecoverVoucherDeletedDataAccess
    Private Const TABLE As String = Nothing

    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
