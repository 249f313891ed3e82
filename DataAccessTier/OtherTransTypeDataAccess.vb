''' <summary>
''' Runs the procedures of OtherTransType.
''' </summary>
Public Class OtherTransTypeDataAccess
    ''' <summary>
    ''' DbHelper.ProcName joins this prefix with every action, so both methods reach procedures of
    ''' the same table.
    ''' </summary>
    Private Const TABLE As String = "OtherTransType"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As OtherTransTypeEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' The parameters come ready-made from the caller, and nothing here checks them.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
