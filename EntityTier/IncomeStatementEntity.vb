''' <summary>
''' A row of IncomeStatement.
''' </summary>
Public Class IncomeStatementEntity
    Inherits RowEntity

    Public Property ID As Integer
    Public Property Name As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
