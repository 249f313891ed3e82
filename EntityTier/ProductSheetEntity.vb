''' <summary>
''' A row of ProductSheet.
''' </summary>
Public Class ProductSheetEntity
    Inherits RowEntity

    Public Property [Date] As Date
    Public Property ID As String
    Public Property Number As String
    Public Property Sign As String
    Public Property Status As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
