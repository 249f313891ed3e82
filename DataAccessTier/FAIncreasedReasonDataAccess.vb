''' <summary>
''' Runs the procedures of FAIncreasedReason.
''' </summary>
Public Class FAIncreasedReasonDataAccess
    ''' <summary>
    ''' Goes before an action only when it has no '_'.
    ''' </summary>
    Private Const TABLE As String = "FAIncreasedReason"

    ''' <summary>
    ''' Entity properties fill the parameters by name.
    ''' </summary>
    Public Shared Function GetAction(ByVal action As String, ByVal entity As FAIncreasedReasonEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
