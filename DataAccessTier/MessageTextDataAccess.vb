''' <summary>
''' Runs the procedures of MessageTextDB.
''' </summary>
Public Class MessageTextDataAccess
    Private Const TABLE As String = "MessageTextDB"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As MessageTextEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
