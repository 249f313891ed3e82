''' <summary>
''' A row of Authorities.
''' </summary>
Public Class AuthoritiesEntity
    Inherits RowEntity

    Public Property userID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
