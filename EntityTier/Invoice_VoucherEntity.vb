''' <summary>
''' A row of Invoice_Voucher.
''' </summary>
Public Class Invoice_VoucherEntity
    Inherits RowEntity

    Public Property VoucherID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
