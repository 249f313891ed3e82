''' <summary>
''' A row of NewYearReward.
''' </summary>
Public Class NewYearRewardEntity
    Inherits RowEntity

    Public Property PositionID As String
    ''' <summary>
    ''' SeniorityID is an Integer and PositionID a String; Amount is 0 when its column is null.
    ''' </summary>
    Public Property SeniorityID As Integer
    Public Property Amount As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class
