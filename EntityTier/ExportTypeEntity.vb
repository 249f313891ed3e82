''' <summary>
''' A sale voucher type; StockKind is Export, ExportReturn or ExportConsignment.
''' </summary>
Public Class ExportTypeEntity
    Inherits RowEntity

    Public Property ID As Object
    Public Property Name As String
    Public Property StockKind As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
