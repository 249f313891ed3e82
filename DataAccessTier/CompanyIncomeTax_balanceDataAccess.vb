''' <summary>
''' Runs the procedures of CompanyIncomeTax_balance. Its Bus names the Status_* procedures that
''' Currency runs, so this class puts its table in front of every name: Status_GetAll runs
''' CompanyIncomeTax_balance_Status_GetAll.
''' </summary>
Public Class CompanyIncomeTax_balanceDataAccess
    Private Const TABLE As String = "CompanyIncomeTax_balance"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As CompanyIncomeTax_balanceEntity) As DataSet
        Return DbHelper.RunEntity(TABLE & "_" & DbHelper.ProcName(Nothing, action), entity)
    End Function

    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(TABLE & "_" & DbHelper.ProcName(Nothing, action), list)
    End Function
End Class
