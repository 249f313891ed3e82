''' <summary>
''' Runs the procedures of Wip.
''' </summary>
Public Class WipDataAccess
    ''' <summary>
    ''' Both methods use this constant as the first argument to DbHelper.ProcName, so it selects the
    ''' Wip procedures.
    ''' </summary>
    Private Const TABLE As String = "Wip"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As WipEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' For calls that supply an IEnumerable rather than one WipEntity.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
