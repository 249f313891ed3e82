''' <summary>
''' A cost of a purchase.
''' </summary>
Public Class ImportCostEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property ImportID As String
    Public Property CurrencyID As String
    ''' <summary>
    ''' ExchangeRate is stored beside Amount and TaxAmount; no conversion between currencies happens
    ''' in this class.
    ''' </summary>
    Public Property ExchangeRate As Double
    Public Property Amount As Double
    Public Property TaxAmount As Double
    ''' <summary>
    ''' Each account has two detail strings, all filled by name from matching columns; a missing
    ''' column leaves the string Nothing.
    ''' </summary>
    Public Property StockAccount As String
    Public Property StockDetail1 As String
    Public Property StockDetail2 As String
    Public Property PayableAccount As String
    Public Property PayableDetail1 As String
    Public Property PayableDetail2 As String
    Public Property TaxAccount As String
    Public Property TaxDetail1 As String
    Public Property TaxDetail2 As String
    Public Property Description As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
