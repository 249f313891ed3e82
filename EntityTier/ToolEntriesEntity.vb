''' <summary>
''' A row of ToolEntries.
''' </summary>
Public Class ToolEntriesEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Month As Integer
    Public Property Year As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
