''' <summary>
''' Runs the procedures of Detail1.
''' </summary>
Public Class Detail1DataAccess
    ''' <summary>
    ''' When passed as actions, the Detail1Constants names hold '_' and so run as named, with no
    ''' second prefix.
    ''' </summary>
    Private Const TABLE As String = "Detail1"

    ''' <summary>
    ''' Entity properties fill the parameters.
    ''' </summary>
    Public Shared Function GetAction(ByVal action As String, ByVal entity As Detail1Entity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' Parameters the list leaves unnamed get DBNull.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
