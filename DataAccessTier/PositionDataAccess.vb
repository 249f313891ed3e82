''' <summary>
''' Runs the procedures of Position.
''' </summary>
Public Class PositionDataAccess
    Private Const TABLE As String = "Position"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As PositionEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
