''' <summary>
''' A row of FixedAsset.
''' </summary>
Public Class FixedAssetEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Name As String
    Public Property OrgCost As Double
    Public Property UsedDate As Date
    ''' <summary>
    ''' LifeMonths is an Integer, so Convert.ChangeType rounds a fractional column value, to even on
    ''' halves: 12.5 becomes 12.
    ''' </summary>
    Public Property LifeMonths As Integer
    Public Property DebitAccountID As String
    Public Property CreditAccountID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
