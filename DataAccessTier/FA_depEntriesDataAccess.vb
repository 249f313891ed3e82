''' <summary>
''' Runs the procedures of FA_depEntries.
''' </summary>
Public Class FA_depEntriesDataAccess
    Private Const TABLE As String = "FA_depEntries"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As FA_depEntriesEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
