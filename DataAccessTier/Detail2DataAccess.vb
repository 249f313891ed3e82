''' <summary>
''' Runs the procedures of Detail2.
''' </summary>
Public Class Detail2DataAccess
    ''' <summary>
    ''' A plain action gets this prefix; one holding '_' or '.' runs under its own cleaned name.
    ''' </summary>
    Private Const TABLE As String = "Detail2"

    ''' <summary>
    ''' Entity members fill the parameters by name.
    ''' </summary>
    Public Shared Function GetAction(ByVal action As String, ByVal entity As Detail2Entity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' Missing names get DBNull.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
