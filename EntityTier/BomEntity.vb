''' <summary>
''' A row of Bom.
''' </summary>
Public Class BomEntity
    Inherits RowEntity

    Public Property product2ID As String
    Public Property productID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
