''' <summary>
''' A row of FA_balance.
''' </summary>
Public Class FA_balanceEntity
    Inherits RowEntity

    Public Property FAID As String
    Public Property Year As Integer
    ''' <summary>
    ''' OrgCost and DepValue stay 0 when their columns are missing or null in the row.
    ''' </summary>
    Public Property OrgCost As Double
    Public Property DepValue As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
