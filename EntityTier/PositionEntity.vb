''' <summary>
''' A row of Position.
''' </summary>
Public Class PositionEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Name As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
