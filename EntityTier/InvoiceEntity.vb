''' <summary>
''' A row of Invoice.
''' </summary>
Public Class InvoiceEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property InvoiceTypeID As Integer
    Public Property DeclareItemID As Integer
    Public Property Serial As String
    Public Property InvoiceNumber As String
    Public Property [Date] As Date
    Public Property ObjectID As String
    Public Property ObjectName As String
    Public Property TaxCode As String
    Public Property Description As String
    ''' <summary>
    ''' Amount, TaxRate and TaxAmount are each read from their own columns; nothing here checks that
    ''' TaxAmount equals Amount times TaxRate.
    ''' </summary>
    Public Property Amount As Double
    Public Property TaxRate As Double
    Public Property TaxAmount As Double
    ''' <summary>
    ''' Status holds the raw column value, since Object properties skip Convert.ChangeType in the
    ''' row constructor.
    ''' </summary>
    Public Property Status As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
