''' <summary>
''' Runs the procedures of Config.
''' </summary>
Public Class ConfigDataAccess
    Private Const TABLE As String = "Config"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As ConfigEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
