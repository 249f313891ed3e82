''' <summary>
''' Runs the procedures of SalaryType; the Bus passes whole procedure names. An action that is SQL
''' text runs as given through SalaryType_RunSql, with the entity's ID and Name as @ID and @Name.
''' </summary>
Public Class SalaryTypeDataAccess
    Private Const TABLE As String = Nothing

    Public Shared Function GetAction(ByVal action As String, ByVal entity As SalaryTypeEntity) As DataSet
        If action.Contains(" ") Then
            If entity Is Nothing Then Return DbHelper.RunValues("SalaryType_RunSql", action)
            Return DbHelper.RunValues("SalaryType_RunSql", action, entity.ID, entity.Name)
        End If
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
