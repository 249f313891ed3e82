''' <summary>
''' Runs the procedures of FA_depEntries. Its actions are plain words of this class, also those
''' with a '_' ("listByMonth_Year"), so the table always goes in front: FA_depEntries_<action>.
''' (ProductSheet runs a "ListByMonth_Year" of its own.)
''' </summary>
Public Class FA_depEntriesDataAccess
    Private Const TABLE As String = "FA_depEntries"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As FA_depEntriesEntity) As DataSet
        Return DbHelper.RunEntity(TABLE & "_" & action, entity)
    End Function

    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(TABLE & "_" & action, list)
    End Function
End Class
