''' <summary>
''' Runs the procedures of Seniorities.
''' </summary>
Public Class SenioritiesDataAccess
    Private Const TABLE As String = "Seniorities"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As SenioritiesEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
