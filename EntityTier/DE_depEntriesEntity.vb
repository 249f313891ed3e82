''' <summary>
''' A row of DE_depEntries.
''' </summary>
Public Class DE_depEntriesEntity
    Inherits RowEntity

    Public Const TABLE_NAME As String = "DE_depEntries"
    Public Property ID As String
    Public Property Month As Integer
    Public Property Year As Integer
    ''' <summary>
    ''' The brackets are needed because Date is a Visual Basic keyword; Month and Year are separate
    ''' fields and are not derived from it here.
    ''' </summary>
    Public Property [Date] As Date
    Public Property Number As String
    Public Property Description As String
    Public Property DebitAccountID As String
    Public Property CreditAccountID As String
    Public Property CurrencyID As String
    ''' <summary>
    ''' Amount goes with CurrencyID, and ConvertedAmount is a second figure; this class does no
    ''' conversion between them.
    ''' </summary>
    Public Property Amount As Double
    Public Property ConvertedAmount As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
