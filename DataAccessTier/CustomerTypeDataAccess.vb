''' <summary>
''' Runs the procedures of CustomerType. Its Bus names the same procedures as CurrencyBus
''' ("[Status_GetAll]"), so the table goes in front of every one: CustomerType_Status_GetAll.
''' </summary>
Public Class CustomerTypeDataAccess
    Private Const TABLE As String = "CustomerType"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As CustomerTypeEntity) As DataSet
        Return DbHelper.RunEntity(TABLE & "_" & DbHelper.ProcName(Nothing, action), entity)
    End Function
End Class
