''' <summary>
''' A row of FinancialInterpretation.
''' </summary>
Public Class FinancialInterpretationEntity
    Inherits RowEntity

    Public Property ID As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
