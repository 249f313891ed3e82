''' <summary>
''' An import tax of a purchase.
''' </summary>
Public Class ImportTaxEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property ImportID As String
    Public Property CurrencyID As String
    ''' <summary>
    ''' ExchangeRate and Amount come straight from their columns; a null ExchangeRate leaves 0.
    ''' </summary>
    Public Property ExchangeRate As Double
    Public Property Amount As Double
    ''' <summary>
    ''' The debit and credit sides each hold an account plus two detail strings, all Nothing when
    ''' their columns are missing or null.
    ''' </summary>
    Public Property DebitAccount As String
    Public Property DebitDetail1 As String
    Public Property DebitDetail2 As String
    Public Property CreditAccount As String
    Public Property CreditDetail1 As String
    Public Property CreditDetail2 As String
    Public Property Description As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
