''' <summary>
''' Runs the procedures of SortVoucherNumber.
''' </summary>
Public Class SortVoucherNumberDataAccess
    Private Const TABLE As String = "SortVoucherNumber"

    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
