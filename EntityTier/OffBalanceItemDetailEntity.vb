''' <summary>
''' A row of OffBalanceItemDetail.
''' </summary>
Public Class OffBalanceItemDetailEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property OffBalanceItemID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
