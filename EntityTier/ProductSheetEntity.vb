''' <summary>
''' A row of ProductSheet.
''' </summary>
Public Class ProductSheetEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Number As String
    ''' <summary>
    ''' [Date] maps to a column named Date.
    ''' </summary>
    Public Property [Date] As Date
    Public Property Sign As String
    Public Property Description As String
    Public Property UserID As String
    ''' <summary>
    ''' Status is Object and gets the raw column value, while Sign and UserID are plain Strings.
    ''' </summary>
    Public Property Status As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
