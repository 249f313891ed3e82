''' <summary>
''' A row of Invoice_impdt.
''' </summary>
Public Class Invoice_impdtEntity
    Inherits RowEntity

    Public Property ImportDetailID As String
    Public Property InvoiceID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
