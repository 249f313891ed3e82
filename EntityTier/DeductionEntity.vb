''' <summary>
''' A row of Deduction.
''' </summary>
Public Class DeductionEntity
    Inherits RowEntity

    Public Const TABLE_NAME As String = "Deduction"
    Public Property ID As Integer
    Public Property Name As String
    ''' <summary>
    ''' Rate is a Double that this class stores as given, without applying any range or scale.
    ''' </summary>
    Public Property Rate As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
