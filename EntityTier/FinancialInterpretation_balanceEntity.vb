''' <summary>
''' A row of FinancialInterpretation_balance.
''' </summary>
Public Class FinancialInterpretation_balanceEntity
    Inherits RowEntity

    Public Property ID As Integer
    Public Property Year As Integer
    Public Property Content As String
    ''' <summary>
    ''' Amount converts from any numeric column type; a null column leaves it 0 rather than Nothing.
    ''' </summary>
    Public Property Amount As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
