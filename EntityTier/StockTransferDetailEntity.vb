''' <summary>
''' A row of StockTransferDetail.
''' </summary>
Public Class StockTransferDetailEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property StockTransferID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
