''' <summary>
''' Runs the procedures of AccDt1: AccDt1_ and the action, also where the action holds a '_'
''' (SearchByDetail1ID_AccountID). The form that takes a plain value hands it to the procedure's
''' parameter.
''' </summary>
Public Class AccDt1DataAccess
    Private Const TABLE As String = "AccDt1"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As AccDt1Entity) As DataSet
        Return DbHelper.RunEntity(TABLE & "_" & action, entity)
    End Function

    Public Shared Function GetAction(ByVal action As String, ByVal value As Object) As DataSet
        Return DbHelper.RunValues(TABLE & "_" & action, value)
    End Function

    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(TABLE & "_" & action, list)
    End Function
End Class
