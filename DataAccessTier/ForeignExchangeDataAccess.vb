''' <summary>
''' Runs the procedures of ForeignExchange.
''' </summary>
Public Class ForeignExchangeDataAccess
    Private Const TABLE As String = "ForeignExchange"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As ForeignExchangeEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
