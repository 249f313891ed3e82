''' <summary>
''' A row of InnerImExport.
''' </summary>
Public Class InnerImExportEntity
    Inherits RowEntity

    Public Property ID As String
    ''' <summary>
    ''' InnerImExTypeID is an Integer while InnerImExportTypeEntity.ID is Object, so matching them
    ''' needs a conversion.
    ''' </summary>
    Public Property InnerImExTypeID As Integer
    Public Property Number As String
    Public Property [Date] As Date
    Public Property StoreID As String
    Public Property ObjectID As String
    Public Property ObjectName As String
    Public Property Description As String
    Public Property InvoiceID As String
    ''' <summary>
    ''' IsAdjustInventory goes through Convert.ChangeType: a numeric column maps nonzero to True,
    ''' and a null column leaves False.
    ''' </summary>
    Public Property IsAdjustInventory As Boolean
    Public Property Status As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
