''' <summary>
''' Runs the procedures of FinancialInterpretation.
''' </summary>
Public Class FinancialInterpretationDataAccess
    ''' <summary>
    ''' The plain "GetList" runs FinancialInterpretation_GetList; an action such as "Report_Year"
    ''' runs under that name alone.
    ''' </summary>
    Private Const TABLE As String = "FinancialInterpretation"

    ''' <summary>
    ''' Entity properties fill the p_ parameters by name.
    ''' </summary>
    Public Shared Function GetAction(ByVal action As String, ByVal entity As FinancialInterpretationEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' Parameters the list does not name get DBNull.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
