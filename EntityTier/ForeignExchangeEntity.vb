''' <summary>
''' A row of ForeignExchange.
''' </summary>
Public Class ForeignExchangeEntity
    Inherits RowEntity

    Public Property CurrencyID As String
    Public Property Month As Integer
    Public Property Year As Integer
    ''' <summary>
    ''' Rate keeps 0, the Double default, when the source column is null or absent.
    ''' </summary>
    Public Property Rate As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
