''' <summary>
''' A row of PayVacation.
''' </summary>
Public Class PayVacationEntity
    Inherits RowEntity

    Public Property EmployeeID As String
    Public Property ID As String
    Public Property Year As Integer
    Public Property SalaryTypeID As Integer
    ''' <summary>
    ''' Days is a Double, so fractional days survive; Status is an Integer here, so it is converted,
    ''' unlike the Object Status of other entities.
    ''' </summary>
    Public Property Days As Double
    Public Property Amount As Double
    Public Property Status As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
