''' <summary>
''' A row of ProductSheetDetail.
''' </summary>
Public Class ProductSheetDetailEntity
    Inherits RowEntity

    Public Property EmployeeID As String
    Public Property ID As String
    Public Property ProductSheetID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
