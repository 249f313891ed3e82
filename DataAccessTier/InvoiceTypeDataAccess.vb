''' <summary>
''' Runs the procedures of InvoiceType.
''' </summary>
Public Class InvoiceTypeDataAccess
    Private Const TABLE As String = "InvoiceType"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As InvoiceTypeEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
