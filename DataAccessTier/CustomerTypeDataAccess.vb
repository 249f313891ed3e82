''' <summary>
''' Runs the procedures of CustomerType.
''' </summary>
Public Class CustomerTypeDataAccess
    Private Const TABLE As String = "CustomerType"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As CustomerTypeEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
