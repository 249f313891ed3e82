''' <summary>
''' Runs the procedures of HistoryVoucher.
''' </summary>
Public Class HistoryVoucherDataAccess
    Private Const TABLE As String = "HistoryVoucher"

    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
