''' <summary>
''' A row of Payroll.
''' </summary>
Public Class PayrollEntity
    Inherits RowEntity

    Public Property EmployeeID As String
    Public Property ID As String
    Public Property Month As Integer
    Public Property Year As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
