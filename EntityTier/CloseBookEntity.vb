''' <summary>
''' A row of CloseBook.
''' </summary>
Public Class CloseBookEntity
    Inherits RowEntity

    Public Property Month As Integer
    Public Property Year As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
