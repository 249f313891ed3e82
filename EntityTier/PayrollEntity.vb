''' <summary>
''' A row of Payroll.
''' </summary>
Public Class PayrollEntity
    Inherits RowEntity

    Public Property EmployeeID As String
    Public Property ID As String
    Public Property Month As Integer
    Public Property Year As Integer
    Public Property SalaryTypeID As Integer
    ''' <summary>
    ''' BasicSalary, WorkDays, Salary, Deduction and Amount are loaded independently; nothing here
    ''' derives Amount from the others.
    ''' </summary>
    Public Property BasicSalary As Double
    Public Property WorkDays As Double
    Public Property Salary As Double
    Public Property Deduction As Double
    Public Property Amount As Double
    ''' <summary>
    ''' Status is an Integer here, so Convert.ChangeType runs on it, and a non-numeric column value
    ''' throws.
    ''' </summary>
    Public Property Status As Integer
    Public Property UserID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
