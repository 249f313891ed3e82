''' <summary>
''' A row of MessageText.
''' </summary>
Public Class MessageTextEntity
    Inherits RowEntity

    Public Property MessageID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
