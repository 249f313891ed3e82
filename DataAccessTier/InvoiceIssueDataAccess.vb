''' <summary>
''' Runs the procedures of InvoiceIssue.
''' </summary>
Public Class InvoiceIssueDataAccess
    Private Const TABLE As String = "InvoiceIssue"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As InvoiceIssueEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
