''' <summary>
''' Runs the procedures of AutoCloseEntries.
''' </summary>
Public Class AutoCloseEntriesDataAccess
    Private Const TABLE As String = "AutoCloseEntries"

    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
