''' <summary>
''' A row of Invoice.
''' </summary>
Public Class InvoiceEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Status As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
