''' <summary>
''' A row of OffBalanceItemDetail.
''' </summary>
Public Class OffBalanceItemDetailEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property OffBalanceItemID As String
    Public Property ProductID As String
    Public Property Quantity As Double
    Public Property Price As Double
    Public Property CurrencyID As String
    ''' <summary>
    ''' Amount and ConvertedAmount are both loaded as stored; this class has no exchange rate, so it
    ''' cannot derive one from the other.
    ''' </summary>
    Public Property Amount As Double
    Public Property ConvertedAmount As Double
    ''' <summary>
    ''' Debit and credit each carry an account and two detail strings, filled by name from the row.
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
