''' <summary>
''' A row of Product.
''' </summary>
Public Class ProductEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Name As String
    Public Property CategoryID As String
    ''' <summary>
    ''' Type is an Integer property; the name Type is legal here and maps to a column named Type.
    ''' </summary>
    Public Property Type As Integer
    Public Property OutsideTrack As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
