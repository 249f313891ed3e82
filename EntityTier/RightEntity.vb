''' <summary>
''' A right, made from its value.
''' </summary>
Public Class RightEntity
    Inherits RowEntity

    Public Property Value As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal value As Integer)
        Me.Value = value
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
