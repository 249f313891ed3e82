''' <summary>
''' Runs the procedures of ControlText.
''' </summary>
Public Class ControlTextDataAccess
    Private Const TABLE As String = "ControlText"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As ControlTextEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
