''' <summary>
''' Runs the procedures of NewYearReward.
''' </summary>
Public Class NewYearRewardDataAccess
    Private Const TABLE As String = "NewYearReward"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As NewYearRewardEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
