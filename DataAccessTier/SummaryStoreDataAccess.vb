''' <summary>
''' Runs the procedures of SummaryStore.
''' </summary>
Public Class SummaryStoreDataAccess
    Private Const TABLE As String = "SummaryStore"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As SummaryStoreEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
