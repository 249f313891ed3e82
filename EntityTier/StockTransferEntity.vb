''' <summary>
''' A row of StockTransfer.
''' </summary>
Public Class StockTransferEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Number As String
    Public Property [Date] As Date
    ''' <summary>
    ''' FromStoreID and ToStoreID are independent strings, and nothing in this class stops them from
    ''' being equal.
    ''' </summary>
    Public Property FromStoreID As String
    Public Property ToStoreID As String
    Public Property ObjectName As String
    Public Property Description As String
    ''' <summary>
    ''' Status is assigned unconverted from its column.
    ''' </summary>
    Public Property Status As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
