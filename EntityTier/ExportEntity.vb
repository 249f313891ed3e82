''' <summary>
''' A sale voucher (a row of A1_Export); ImportID is the purchase that a return or a
''' consignment goes against.
''' </summary>
Public Class ExportEntity
    Inherits RowEntity

    Public Property ExportTypeID As String
    Public Property ID As String
    Public Property Number As String
    Public Property [Date] As Date
    Public Property ObjectID As String
    Public Property ObjectName As String
    Public Property Description As String
    Public Property InvoiceID As String
    Public Property ImportID As String
    Public Property Status As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
