''' <summary>
''' Runs the procedures of SummaryStore_Store.
''' </summary>
Public Class SummaryStore_StoreDataAccess
    ''' <summary>
    ''' The underscore is part of the name that goes to DbHelper.ProcName, just as it stands in the
    ''' class and entity names.
    ''' </summary>
    Private Const TABLE As String = "SummaryStore_Store"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As SummaryStore_StoreEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' The list form; whatever IEnumerable is given goes straight to DbHelper.RunList.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
