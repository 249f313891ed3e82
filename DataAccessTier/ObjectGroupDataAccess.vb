''' <summary>
''' Runs the procedures of ObjectGroup.
''' </summary>
Public Class ObjectGroupDataAccess
    Private Const TABLE As String = "ObjectGroup"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As ObjectGroupEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
