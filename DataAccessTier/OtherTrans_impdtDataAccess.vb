''' <summary>
''' Runs the procedures of OtherTrans_impdt.
''' </summary>
Public Class OtherTrans_impdtDataAccess
    ''' <summary>
    ''' DbHelper.ProcName pairs this name with each action. Changing it moves both the entity calls
    ''' and the list calls at once.
    ''' </summary>
    Private Const TABLE As String = "OtherTrans_impdt"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As OtherTrans_impdtEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' The parameters come ready-made from the caller, and nothing here checks them.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
