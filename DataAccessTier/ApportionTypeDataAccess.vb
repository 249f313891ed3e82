''' <summary>
''' Runs the procedures of ApportionType.
''' </summary>
Public Class ApportionTypeDataAccess
    Private Const TABLE As String = "ApportionType"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As ApportionTypeEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
