''' <summary>
''' Runs the procedures of DamageTool.
''' </summary>
Public Class DamageToolDataAccess
    Private Const TABLE As String = "DamageTool"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As DamageToolEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
