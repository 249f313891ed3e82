''' <summary>
''' A row of DeclareItem.
''' </summary>
Public Class DeclareItemEntity
    Inherits RowEntity

    Public Const TABLE_NAME As String = "DeclareItem"
    Public Property ID As Integer
    Public Property Name As String
    ''' <summary>
    ''' An Integer, as ID is; it links a declare item to an invoice type.
    ''' </summary>
    Public Property InvoiceTypeID As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
