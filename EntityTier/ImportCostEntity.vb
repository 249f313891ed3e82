''' <summary>
''' A row of ImportCost.
''' </summary>
Public Class ImportCostEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property ImportID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
