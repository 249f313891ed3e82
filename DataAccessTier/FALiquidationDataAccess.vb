''' <summary>
''' Runs the procedures of FALiquidation.
''' </summary>
Public Class FALiquidationDataAccess
    Private Const TABLE As String = "FALiquidation"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As FALiquidationEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
