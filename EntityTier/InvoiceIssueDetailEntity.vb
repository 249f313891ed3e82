''' <summary>
''' A row of InvoiceIssueDetail.
''' </summary>
Public Class InvoiceIssueDetailEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property InvoiceIssueID As String
    Public Property Name As String
    Public Property FormNo As String
    Public Property Serial As String
    ''' <summary>
    ''' FromNumber and ToNumber are Integers, so a numeric column converts with rounding; nothing
    ''' here checks that FromNumber is at most ToNumber.
    ''' </summary>
    Public Property FromNumber As Integer
    Public Property ToNumber As Integer
    Public Property IsUsing As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
