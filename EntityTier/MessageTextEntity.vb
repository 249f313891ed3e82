''' <summary>
''' A row of MessageTextDB.
''' </summary>
Public Class MessageTextEntity
    Inherits RowEntity

    Public Property MessageID As String
    Public Property Text As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
