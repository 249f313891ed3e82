''' <summary>
''' A row of OtherTransVatInvoice.
''' </summary>
Public Class OtherTransVatInvoiceEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property OtherTransID As String
    Public Property Serial As String
    Public Property InvoiceNumber As String
    ''' <summary>
    ''' InvoiceDate keeps Date.MinValue when its column is null or absent.
    ''' </summary>
    Public Property InvoiceDate As Date
    Public Property ObjectName As String
    Public Property TaxCode As String
    Public Property Description As String
    ''' <summary>
    ''' Amount, TaxRate and TaxAmount are read as stored, and no tax is computed from them here.
    ''' </summary>
    Public Property Amount As Double
    Public Property TaxRate As Double
    Public Property TaxAmount As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
