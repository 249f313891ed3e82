''' <summary>
''' Runs the procedures of TimeSheetDetail; the Bus passes whole procedure names.
''' </summary>
Public Class TimeSheetDetailDataAccess
    Private Const TABLE As String = Nothing

    Public Shared Function GetAction(ByVal action As String, ByVal entity As TimeSheetDetailEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
