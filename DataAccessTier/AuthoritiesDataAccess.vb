''' <summary>
''' Runs the procedures of Authorities. The forms that take Strings hand them to the procedure's
''' parameters in order.
''' </summary>
Public Class AuthoritiesDataAccess
    Private Const TABLE As String = "Authorities"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As AuthoritiesEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    Public Shared Function GetAction(ByVal action As String, ByVal userID As Object) As DataSet
        Return DbHelper.RunValues(DbHelper.ProcName(TABLE, action), userID)
    End Function

    Public Shared Function GetAction(ByVal action As String, ByVal userID As String, ByVal itemID As String) As DataSet
        Return DbHelper.RunValues(DbHelper.ProcName(TABLE, action), userID, itemID)
    End Function
End Class
