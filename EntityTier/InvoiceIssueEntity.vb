''' <summary>
''' A row of InvoiceIssue.
''' </summary>
Public Class InvoiceIssueEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Number As String
    ''' <summary>
    ''' [Date] is bracketed because Date is a Visual Basic keyword, but the column must still be
    ''' named Date.
    ''' </summary>
    Public Property [Date] As Date
    Public Property Description As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
