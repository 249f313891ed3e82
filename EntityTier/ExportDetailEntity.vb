''' <summary>
''' A sale line; CostAmount is the stock value it takes out.
''' </summary>
Public Class ExportDetailEntity
    Inherits RowEntity

    Public Property ExportID As String
    Public Property ID As String
    Public Property ProductID As String
    Public Property StoreID As String
    Public Property Quantity As Double
    Public Property Price As Double
    Public Property CurrencyID As String
    ''' <summary>
    ''' ExchangeRate goes with CurrencyID; this class does no conversion, so Amount, TaxAmount and
    ''' CostAmount are stored exactly as they are set.
    ''' </summary>
    Public Property ExchangeRate As Double
    Public Property Amount As Double
    Public Property TaxAmount As Double
    Public Property CostAmount As Double
    ''' <summary>
    ''' Five groups follow: receivable, sale, tax, cost and stock. Each is an account plus its
    ''' Detail1 and Detail2 codes, all Strings like AccountEntity.ID and the Detail1Entity and
    ''' Detail2Entity IDs.
    ''' </summary>
    Public Property ReceivableAccount As String
    Public Property ReceivableDetail1 As String
    Public Property ReceivableDetail2 As String
    Public Property SaleAccount As String
    Public Property SaleDetail1 As String
    Public Property SaleDetail2 As String
    Public Property TaxAccount As String
    Public Property TaxDetail1 As String
    Public Property TaxDetail2 As String
    Public Property CostAccount As String
    Public Property CostDetail1 As String
    Public Property CostDetail2 As String
    Public Property StockAccount As String
    Public Property StockDetail1 As String
    Public Property StockDetail2 As String
    Public Property Description As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
