''' <summary>
''' A row of FreeInvoiceDetail.
''' </summary>
Public Class FreeInvoiceDetailEntity
    Inherits RowEntity

    Public Property FreeInvoiceID As String
    Public Property ID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
