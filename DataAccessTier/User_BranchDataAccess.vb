''' <summary>
''' Runs the procedures of User_Branch.
''' </summary>
Public Class User_BranchDataAccess
    ''' <summary>
    ''' The underscore is kept in the name that both methods pass to DbHelper.ProcName.
    ''' </summary>
    Private Const TABLE As String = "User_Branch"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As User_BranchEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' The list form; the IEnumerable is handed to DbHelper.RunList without change.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
