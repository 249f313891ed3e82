''' <summary>
''' A row of DE_balance.
''' </summary>
Public Class DE_balanceEntity
    Inherits RowEntity

    ''' <summary>
    ''' A Const, so it can be read as DE_balanceEntity.TABLE_NAME without an instance.
    ''' </summary>
    Public Const TABLE_NAME As String = "DE_balance"
    Public Property DEID As String
    Public Property Year As Integer
    Public Property Name As String
    Public Property Amount As Double
    Public Property ProgAppValue As Double
    ''' <summary>
    ''' Amount, ProgAppValue and Months are stored side by side; this class does not compute any one
    ''' of them from the others.
    ''' </summary>
    Public Property Months As Integer
    Public Property DebitAccountID As String
    Public Property CreditAccountID As String
    Public Property CurrencyID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
