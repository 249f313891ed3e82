''' <summary>
''' A row of User.
''' </summary>
Public Class UserEntity
    Inherits RowEntity

    Public Property passWord As String
    Public Property userID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
