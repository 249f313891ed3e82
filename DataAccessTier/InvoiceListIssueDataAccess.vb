''' <summary>
''' Runs the procedures of InvoiceListIssue.
''' </summary>
Public Class InvoiceListIssueDataAccess
    Private Const TABLE As String = "InvoiceListIssue"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As InvoiceListIssueEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
