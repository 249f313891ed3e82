''' <summary>
''' A row of ImportType.
''' </summary>
Public Class ImportTypeEntity
    Inherits RowEntity

    Public Property ID As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
