''' <summary>
''' A row of CustomerType.
''' </summary>
Public Class CustomerTypeEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Name As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
