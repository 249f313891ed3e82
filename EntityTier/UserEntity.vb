''' <summary>
''' A row of AppUser.
''' </summary>
Public Class UserEntity
    Inherits RowEntity

    Public Property userID As String
    Public Property userName As String
    Public Property passWord As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Forwards the row to RowEntity; this class maps no columns itself.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
