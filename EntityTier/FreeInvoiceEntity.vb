''' <summary>
''' A row of FreeInvoice.
''' </summary>
Public Class FreeInvoiceEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Serial As String
    Public Property InvoiceNumber As String
    Public Property [Date] As Date
    Public Property ObjectID As String
    Public Property ObjectName As String
    Public Property TaxCode As String
    Public Property Description As String
    ''' <summary>
    ''' Status is typed Object, so the row constructor assigns the raw column value with no
    ''' conversion, and a null column leaves it Nothing.
    ''' </summary>
    Public Property Status As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
