''' <summary>
''' A row of ProductSheetDetail.
''' </summary>
Public Class ProductSheetDetailEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property ProductSheetID As String
    Public Property EmployeeID As String
    Public Property ProductID As String
    Public Property Quantity As Double
    Public Property Price As Double
    ''' <summary>
    ''' Amount is read from its column, not computed from Quantity and Price, so the two may differ.
    ''' </summary>
    Public Property Amount As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
