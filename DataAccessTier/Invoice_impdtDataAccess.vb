''' <summary>
''' Runs the procedures of Invoice_impdt.
''' </summary>
Public Class Invoice_impdtDataAccess
    ''' <summary>
    ''' DbHelper.ProcName pairs this name with each action. Changing it moves both the entity calls
    ''' and the list calls at once.
    ''' </summary>
    Private Const TABLE As String = "Invoice_impdt"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As Invoice_impdtEntity) As DataSet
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
