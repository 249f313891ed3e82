''' <summary>
''' Runs the procedures of Store.
''' </summary>
Public Class StoreDataAccess
    Private Const TABLE As String = "Store"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As StoreEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
