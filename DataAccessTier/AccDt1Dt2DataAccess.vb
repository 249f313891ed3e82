''' <summary>
''' Runs the procedures of AccDt1Dt2.
''' </summary>
Public Class AccDt1Dt2DataAccess
    ''' <summary>
    ''' Goes before plain actions only: "Save" runs AccDt1Dt2_Save.
    ''' </summary>
    Private Const TABLE As String = "AccDt1Dt2"

    ''' <summary>
    ''' Entity properties fill the p_ parameters by name.
    ''' </summary>
    Public Shared Function GetAction(ByVal action As String, ByVal entity As AccDt1Dt2Entity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' Parameters the list leaves unnamed get DBNull.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
