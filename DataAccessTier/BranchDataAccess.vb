''' <summary>
''' Runs the procedures of Branch.
''' </summary>
Public Class BranchDataAccess
    Private Const TABLE As String = "Branch"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As BranchEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
