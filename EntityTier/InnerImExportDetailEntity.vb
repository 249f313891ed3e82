''' <summary>
''' A row of InnerImExportDetail.
''' </summary>
Public Class InnerImExportDetailEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property InnerImExportID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
