''' <summary>
''' Runs the procedures of FA_balance. Its actions are plain words of this class, also those
''' with a '_' ("getApportionValueByMonth_Year"), so the table always goes in front: FA_balance_<action>.
''' </summary>
Public Class FA_balanceDataAccess
    Private Const TABLE As String = "FA_balance"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As FA_balanceEntity) As DataSet
        Return DbHelper.RunEntity(TABLE & "_" & action, entity)
    End Function

    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(TABLE & "_" & action, list)
    End Function
End Class
