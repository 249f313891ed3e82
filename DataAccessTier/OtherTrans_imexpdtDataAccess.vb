''' <summary>
''' Runs the procedures of OtherTrans_imexpdt.
''' </summary>
Public Class OtherTrans_imexpdtDataAccess
    ''' <summary>
    ''' DbHelper.ProcName joins this prefix with every action. Renaming it changes the procedure
    ''' that both methods below call.
    ''' </summary>
    Private Const TABLE As String = "OtherTrans_imexpdt"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As OtherTrans_imexpdtEntity) As DataSet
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
