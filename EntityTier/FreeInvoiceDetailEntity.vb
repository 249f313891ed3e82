''' <summary>
''' A row of FreeInvoiceDetail.
''' </summary>
Public Class FreeInvoiceDetailEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property FreeInvoiceID As String
    Public Property Description As String
    Public Property Quantity As Double
    Public Property Price As Double
    ''' <summary>
    ''' Amount and TaxAmount are read as stored; this class never computes them from Quantity, Price
    ''' or TaxRate, so callers must keep them consistent.
    ''' </summary>
    Public Property Amount As Double
    Public Property TaxRate As Double
    Public Property TaxAmount As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
