''' <summary>
''' Runs the procedures of ImportDetail.
''' </summary>
Public Class ImportDetailDataAccess
    ''' <summary>
    ''' DbHelper.ProcName joins this prefix with every action, so both methods reach procedures of
    ''' the same table.
    ''' </summary>
    Private Const TABLE As String = "ImportDetail"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As ImportDetailEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' The list goes to RunList as the caller built it. Nothing here checks it for Nothing or
    ''' empty.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
