''' <summary>
''' A row of InnerImExportType.
''' </summary>
Public Class InnerImExportTypeEntity
    Inherits RowEntity

    ''' <summary>
    ''' ID is Object, so it receives the column's raw value unconverted, or stays Nothing when the
    ''' column is null.
    ''' </summary>
    Public Property ID As Object
    Public Property Name As String
    Public Property IsImport As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
