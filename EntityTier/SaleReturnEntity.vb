''' <summary>
''' A sale return (a row of Table_Sys_SaleReturn) against the sale ExportID.
''' </summary>
Public Class SaleReturnEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Number As String
    Public Property [Date] As Date
    Public Property ObjectID As String
    Public Property ObjectName As String
    Public Property Description As String
    Public Property ExportID As String
    Public Property Status As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
