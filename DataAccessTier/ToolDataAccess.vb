''' <summary>
''' Runs the procedures of Tool.
''' </summary>
Public Class ToolDataAccess
    Private Const TABLE As String = "Tool"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As ToolEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
