''' <summary>
''' Runs the procedures of Currency.
''' </summary>
Public Class CurrencyDataAccess
    Private Const TABLE As String = "Currency"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As CurrencyEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
