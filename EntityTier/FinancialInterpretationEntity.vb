''' <summary>
''' A row of FinancialInterpretation.
''' </summary>
Public Class FinancialInterpretationEntity
    Inherits RowEntity

    Public Property ID As Integer
    Public Property GroupID As Integer
    Public Property Name As String
    ''' <summary>
    ''' IsHeader and IsCommonInfo go through Convert.ChangeType, so a numeric column converts
    ''' nonzero to True and 0 to False.
    ''' </summary>
    Public Property IsHeader As Boolean
    Public Property IsCommonInfo As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
