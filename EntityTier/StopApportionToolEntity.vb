''' <summary>
''' A row of StopApportionTool.
''' </summary>
Public Class StopApportionToolEntity
    Inherits RowEntity

    Public Property ProductID As String
    ''' <summary>
    ''' StopDate keeps Date.MinValue when its column is missing or null.
    ''' </summary>
    Public Property StopDate As Date
    Public Property Description As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
