''' <summary>
''' A row of InvoicePage.
''' </summary>
Public Class InvoicePageEntity
    Inherits RowEntity

    Public Property ID As Integer
    ''' <summary>
    ''' InvoiceListIssueID is an Integer, like the ID of InvoiceListIssueEntity; a null column
    ''' leaves it 0.
    ''' </summary>
    Public Property InvoiceListIssueID As Integer
    Public Property InvoiceNumber As String
    Public Property Description As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
