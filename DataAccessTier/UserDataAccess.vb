''' <summary>
''' Runs the procedures of AppUser.
''' </summary>
Public Class UserDataAccess
    Private Const TABLE As String = "AppUser"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As UserEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
