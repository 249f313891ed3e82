''' <summary>
''' A row of ImportDetail.
''' </summary>
Public Class ImportDetailEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property ImportID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
