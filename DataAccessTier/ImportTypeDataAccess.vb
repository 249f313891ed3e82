''' <summary>
''' Runs the procedures of ImportType.
''' </summary>
Public Class ImportTypeDataAccess
    Private Const TABLE As String = "ImportType"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As ImportTypeEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
