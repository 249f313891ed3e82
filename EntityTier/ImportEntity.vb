''' <summary>
''' A row of Import.
''' </summary>
Public Class ImportEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property ImportTypeID As Integer
    Public Property Number As String
    Public Property Status As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
