''' <summary>
''' Runs the procedures of SaleReturn; the Bus passes whole procedure names. An action that is SQL
''' text runs as given through SaleReturn_RunSql.
''' </summary>
Public Class SaleReturnDataAccess
    Private Const TABLE As String = Nothing

    Public Shared Function GetAction(ByVal action As String, ByVal entity As SaleReturnEntity) As DataSet
        If action.Contains(" ") Then Return DbHelper.RunValues("SaleReturn_RunSql", action)
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
