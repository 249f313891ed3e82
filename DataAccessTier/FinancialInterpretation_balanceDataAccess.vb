''' <summary>
''' Runs the procedures of FinancialInterpretation_balance.
''' </summary>
Public Class FinancialInterpretation_balanceDataAccess
    ''' <summary>
    ''' The '_' in this table name does not stop the prefix: "Save" runs
    ''' FinancialInterpretation_balance_Save.
    ''' </summary>
    Private Const TABLE As String = "FinancialInterpretation_balance"

    ''' <summary>
    ''' Entity members fill the parameters, ignoring case.
    ''' </summary>
    Public Shared Function GetAction(ByVal action As String, ByVal entity As FinancialInterpretation_balanceEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' Parameters the list leaves unnamed get DBNull.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
