''' <summary>
''' Runs the procedures of AccDt1. The form that takes a plain value hands it to the procedure's
''' parameter.
''' </summary>
Public Class AccDt1DataAccess
    Private Const TABLE As String = "AccDt1"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As AccDt1Entity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    Public Shared Function GetAction(ByVal action As String, ByVal value As Object) As DataSet
        Return DbHelper.RunValues(DbHelper.ProcName(TABLE, action), value)
    End Function

    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
