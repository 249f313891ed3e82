''' <summary>
''' A sale return line; CostAmount is the stock value it brings back.
''' </summary>
Public Class SaleReturnDetailEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property SaleReturnID As String
    Public Property ProductID As String
    Public Property StoreID As String
    Public Property Quantity As Double
    Public Property Price As Double
    Public Property CurrencyID As String
    Public Property ExchangeRate As Double
    ''' <summary>
    ''' Amount, TaxAmount and CostAmount are three stored values; nothing here computes them from
    ''' Quantity, Price or ExchangeRate.
    ''' </summary>
    Public Property Amount As Double
    Public Property TaxAmount As Double
    Public Property CostAmount As Double
    ''' <summary>
    ''' Five account groups (sale return, payable, tax, stock, cost) each hold an account and two
    ''' detail strings, filled by name.
    ''' </summary>
    Public Property SaleReturnAccount As String
    Public Property SaleReturnDetail1 As String
    Public Property SaleReturnDetail2 As String
    Public Property PayableAccount As String
    Public Property PayableDetail1 As String
    Public Property PayableDetail2 As String
    Public Property TaxAccount As String
    Public Property TaxDetail1 As String
    Public Property TaxDetail2 As String
    Public Property StockAccount As String
    Public Property StockDetail1 As String
    Public Property StockDetail2 As String
    Public Property CostAccount As String
    Public Property CostDetail1 As String
    Public Property CostDetail2 As String
    Public Property Description As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        ' The row constructor converts each numeric column with Convert.ChangeType, so a column
        ' holding text that cannot be parsed throws a FormatException.
        MyBase.New(row)
    End Sub
End Class
