''' <summary>
''' A row of ImportTax.
''' </summary>
Public Class ImportTaxEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property ImportID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
