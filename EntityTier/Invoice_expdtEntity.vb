''' <summary>
''' A row of Invoice_expdt.
''' </summary>
Public Class Invoice_expdtEntity
    Inherits RowEntity

    Public Property ExportDetailID As String
    Public Property InvoiceID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
