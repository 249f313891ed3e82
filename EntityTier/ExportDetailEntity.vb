''' <summary>
''' A row of ExportDetail.
''' </summary>
Public Class ExportDetailEntity
    Inherits RowEntity

    Public Property ExportID As String
    Public Property ID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
