''' <summary>
''' A row of Config.
''' </summary>
Public Class ConfigEntity
    Inherits RowEntity

    Public Property Name As String
    Public Property Value As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
