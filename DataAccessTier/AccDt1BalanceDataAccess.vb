''' <summary>
''' Runs the procedures of AccDt1Balance. Its Bus names the same report procedures as
''' AccBalanceBus ("sp_balance_GetSumOpenDebitVND"), so the table goes in front of every one:
''' AccDt1Balance_sp_balance_GetSumOpenDebitVND.
''' </summary>
Public Class AccDt1BalanceDataAccess
    Private Const TABLE As String = "AccDt1Balance"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As AccDt1BalanceEntity) As DataSet
        Return DbHelper.RunEntity(TABLE & "_" & action, entity)
    End Function
End Class
