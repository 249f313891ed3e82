''' <summary>
''' Runs the procedures of Section.
''' </summary>
Public Class SectionDataAccess
    Private Const TABLE As String = "Section"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As SectionEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
