''' <summary>
''' A row of Invoice_impCost.
''' </summary>
Public Class Invoice_impCostEntity
    Inherits RowEntity

    Public Property ImportCostID As String
    Public Property InvoiceID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
