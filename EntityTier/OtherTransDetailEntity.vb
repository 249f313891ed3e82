''' <summary>
''' A row of OtherTransDetail.
''' </summary>
Public Class OtherTransDetailEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property OtherTransID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
