''' <summary>
''' Runs the report procedures that ReportBus names, and returns the first table.
''' </summary>
Public Class ReportDataAccess
    Public Shared Function GetTableForReport(ByVal proc As String, ByVal list As IEnumerable) As DataTable
        Return DbHelper.RunList(DbHelper.ProcName(Nothing, proc), list).Tables(0)
    End Function
End Class
