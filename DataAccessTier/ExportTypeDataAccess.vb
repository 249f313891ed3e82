''' <summary>
''' Runs the procedures of ExportType.
''' </summary>
Public Class ExportTypeDataAccess
    Private Const TABLE As String = "ExportType"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As ExportTypeEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
