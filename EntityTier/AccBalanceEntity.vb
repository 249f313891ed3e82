''' <summary>
''' A row of AccBalance.
''' </summary>
Public Class AccBalanceEntity
    Inherits RowEntity

    Public Property AccountID As String
    Public Property CurrencyID As String
    Public Property Year As Integer
    ''' <summary>
    ''' Opening balances keep debit and credit apart, each held once in VND and once in the currency
    ''' that CurrencyID names.
    ''' </summary>
    Public Property OpenDebitVND As Double
    Public Property OpenCreditVND As Double
    Public Property OpenDebitCurrency As Double
    Public Property OpenCreditCurrency As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
