''' <summary>
''' Runs the procedures of SalaryType.
''' </summary>
Public Class SalaryTypeDataAccess
    Private Const TABLE As String = "SalaryType"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As SalaryTypeEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
