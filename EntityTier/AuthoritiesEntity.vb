''' <summary>
''' A row of Authorities.
''' </summary>
Public Class AuthoritiesEntity
    Inherits RowEntity

    Public Property userID As String
    Public Property itemID As String
    ' The value of the right given, as RightBus.getItemRightByValue takes it.
    Public Property RightValue As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
