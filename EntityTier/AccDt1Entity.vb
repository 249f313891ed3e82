''' <summary>
''' A row of AccDt1.
''' </summary>
Public Class AccDt1Entity
    Inherits RowEntity

    Public Property AccountID As String
    Public Property Detail1ID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
