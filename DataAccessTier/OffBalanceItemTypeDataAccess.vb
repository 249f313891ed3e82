''' <summary>
''' Runs the procedures of OffBalanceItemType.
''' </summary>
Public Class OffBalanceItemTypeDataAccess
    ''' <summary>
    ''' DbHelper.ProcName joins this prefix with each action that GetAction receives.
    ''' </summary>
    Private Const TABLE As String = "OffBalanceItemType"

    ''' <summary>
    ''' The whole entity goes to RunEntity, and this method maps none of its fields itself.
    ''' </summary>
    Public Shared Function GetAction(ByVal action As String, ByVal entity As OffBalanceItemTypeEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
