''' <summary>
''' Runs the procedures of TaxRate.
''' </summary>
Public Class TaxRateDataAccess
    Private Const TABLE As String = "TaxRate"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As TaxRateEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
