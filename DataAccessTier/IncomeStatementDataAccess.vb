''' <summary>
''' Runs the procedures of IncomeStatement.
''' </summary>
Public Class IncomeStatementDataAccess
    ''' <summary>
    ''' DbHelper.ProcName joins this prefix with every action. Renaming it changes the procedure
    ''' that both methods below call.
    ''' </summary>
    Private Const TABLE As String = "IncomeStatement"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As IncomeStatementEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' The parameters come ready-made from the caller, and nothing here checks them.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
