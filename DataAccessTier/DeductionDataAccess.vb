''' <summary>
''' Runs the procedures of Deduction.
''' </summary>
Public Class DeductionDataAccess
    Private Const TABLE As String = "Deduction"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As DeductionEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
