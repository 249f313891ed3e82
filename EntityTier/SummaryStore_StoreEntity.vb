''' <summary>
''' A row of SummaryStore_Store.
''' </summary>
Public Class SummaryStore_StoreEntity
    Inherits RowEntity

    Public Property StoreID As String
    Public Property SummaryStoreID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
