''' <summary>
''' A row of SaleReturnDetail.
''' </summary>
Public Class SaleReturnDetailEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property SaleReturnID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
