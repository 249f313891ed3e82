''' <summary>
''' A row of Export.
''' </summary>
Public Class ExportEntity
    Inherits RowEntity

    Public Property ExportTypeID As String
    Public Property ID As String
    Public Property Number As String
    Public Property Status As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
