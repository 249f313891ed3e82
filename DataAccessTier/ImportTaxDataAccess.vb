''' <summary>
''' Runs the procedures of ImportTax.
''' </summary>
Public Class ImportTaxDataAccess
    ''' <summary>
    ''' DbHelper.ProcName pairs this name with each action. Changing it moves both the entity calls
    ''' and the list calls at once.
    ''' </summary>
    Private Const TABLE As String = "ImportTax"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As ImportTaxEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' The caller builds the list, and it reaches RunList with no check or change here.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
