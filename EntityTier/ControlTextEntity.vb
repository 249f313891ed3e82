''' <summary>
''' A row of ControlText.
''' </summary>
Public Class ControlTextEntity
    Inherits RowEntity

    Public Property Name As String
    Public Property Text As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
