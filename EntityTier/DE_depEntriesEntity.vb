''' <summary>
''' A row of DE_depEntries.
''' </summary>
Public Class DE_depEntriesEntity
    Inherits RowEntity

    Public Const TABLE_NAME As String = "DE_depEntries"
    Public Property ID As String
    Public Property Month As Integer
    Public Property Year As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
