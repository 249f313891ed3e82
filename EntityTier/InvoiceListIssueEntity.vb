''' <summary>
''' A row of InvoiceListIssue.
''' </summary>
Public Class InvoiceListIssueEntity
    Inherits RowEntity

    Public Property ID As Integer
    ''' <summary>
    ''' InvoiceIssueDetailID is a String while this row's own ID is an Integer; both convert from
    ''' their columns.
    ''' </summary>
    Public Property InvoiceIssueDetailID As String
    Public Property FromNumber As Integer
    Public Property ToNumber As Integer
    Public Property [Date] As Date
    Public Property Description As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
