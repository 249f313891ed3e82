''' <summary>
''' A row of OtherTransDetail.
''' </summary>
Public Class OtherTransDetailEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property OtherTransID As String
    Public Property Description As String
    Public Property CurrencyID As String
    ''' <summary>
    ''' Amount, ConvertedAmount, TaxAmount and TaxConvertedAmount are four independent columns, and
    ''' this class computes none of them.
    ''' </summary>
    Public Property Amount As Double
    Public Property ConvertedAmount As Double
    ''' <summary>
    ''' The debit, credit and tax sides each hold an account and two detail strings, all Nothing
    ''' when missing.
    ''' </summary>
    Public Property DebitAccount As String
    Public Property DebitDetail1 As String
    Public Property DebitDetail2 As String
    Public Property CreditAccount As String
    Public Property CreditDetail1 As String
    Public Property CreditDetail2 As String
    Public Property TaxAccount As String
    Public Property TaxDetail1 As String
    Public Property TaxDetail2 As String
    Public Property TaxAmount As Double
    Public Property TaxConvertedAmount As Double
    ''' <summary>
    ''' RefID is loaded like the other strings and stays Nothing when its column is null.
    ''' </summary>
    Public Property RefID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
