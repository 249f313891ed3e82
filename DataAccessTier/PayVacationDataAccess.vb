''' <summary>
''' Runs the procedures of PayVacation.
''' </summary>
Public Class PayVacationDataAccess
    ''' <summary>
    ''' DbHelper.ProcName joins this prefix with every action, so both methods reach procedures of
    ''' the same table.
    ''' </summary>
    Private Const TABLE As String = "PayVacation"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As PayVacationEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' The caller builds the list, and it reaches RunList with no check or change here.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
