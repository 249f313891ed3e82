''' <summary>
''' A row of Invoice_Voucher.
''' </summary>
Public Class Invoice_VoucherEntity
    Inherits RowEntity

    Public Property VoucherID As String
    Public Property InvoiceID As String
    ''' <summary>
    ''' SeriNumber is spelled as it stands, and the row constructor finds its column only under that
    ''' same name.
    ''' </summary>
    Public Property SeriNumber As String
    Public Property InvoiceNumber As String
    Public Property InvoiceDate As Date
    ''' <summary>
    ''' PrintNumber stays 0 when its column is null.
    ''' </summary>
    Public Property PrintNumber As Integer
    Public Property TaxRateID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
