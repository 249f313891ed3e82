''' <summary>
''' A row of TetBonus.
''' </summary>
Public Class TetBonusEntity
    Inherits RowEntity

    Public Property EmployeeID As String
    Public Property ID As String
    Public Property Year As Integer
    Public Property SalaryTypeID As Integer
    Public Property Amount As Double
    Public Property Status As Integer

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Forwards the row to the RowEntity constructor; this class itself reads none of the row's
    ''' columns into its properties.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
