''' <summary>
''' A row of SalaryType.
''' </summary>
Public Class SalaryTypeEntity
    Inherits RowEntity

    Public Property ID As Integer
    Public Property Name As String
    ''' <summary>
    ''' WorkDays is an Integer here, unlike the Double WorkDays of PayrollEntity.
    ''' </summary>
    Public Property WorkDays As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
