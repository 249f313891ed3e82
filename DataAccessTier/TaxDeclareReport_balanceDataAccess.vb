''' <summary>
''' Runs the procedures of TaxDeclareReport_balance.
''' </summary>
Public Class TaxDeclareReport_balanceDataAccess
    ''' <summary>
    ''' Same text as TAXDECLARE_BALANCE.TABLE_NAME; the two are separate constants and must be
    ''' changed together.
    ''' </summary>
    Private Const TABLE As String = "TaxDeclareReport_balance"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As TaxDeclareReport_balanceEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' The list form; an action such as TAXDECLARE_BALANCE.LIST_BY_MONTH_YEAR would reach
    ''' DbHelper.ProcName together with this TABLE.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
