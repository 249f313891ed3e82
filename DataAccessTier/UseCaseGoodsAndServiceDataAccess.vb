''' <summary>
''' Runs the procedures of UseCaseGoodsAndService.
''' </summary>
Public Class UseCaseGoodsAndServiceDataAccess
    ''' <summary>
    ''' Only entity calls exist here; this name and the action together give the procedure name.
    ''' </summary>
    Private Const TABLE As String = "UseCaseGoodsAndService"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As UseCaseGoodsAndServiceEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
