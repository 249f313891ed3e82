''' <summary>
''' A row of AccDt1Dt2Balance.
''' </summary>
Public Class AccDt1Dt2BalanceEntity
    Inherits RowEntity

    Public Property AccountID As String
    Public Property CurrencyID As String
    Public Property Detail1ID As String
    ''' <summary>
    ''' Adds Detail2ID to the AccDt1BalanceEntity fields, so the four opening amounts below apply to
    ''' one account, currency, Detail1, Detail2 and year.
    ''' </summary>
    Public Property Detail2ID As String
    Public Property Year As Integer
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
