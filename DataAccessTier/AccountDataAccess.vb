''' <summary>
''' Runs the procedures of Account. The forms that take a String hand it to the procedure's
''' parameter.
''' </summary>
Public Class AccountDataAccess
    Private Const TABLE As String = "Account"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As AccountEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    Public Shared Function GetAction(ByVal action As String, ByVal value As String) As DataSet
        Return DbHelper.RunValues(DbHelper.ProcName(TABLE, action), value)
    End Function

    Public Shared Function GetAction1(ByVal action As String, ByVal accCodeString As String) As DataSet
        Return DbHelper.RunValues(DbHelper.ProcName(TABLE, action), accCodeString)
    End Function

    Public Shared Function GetAction2(ByVal action As String, ByVal strSearch As String) As DataSet
        Return DbHelper.RunValues(DbHelper.ProcName(TABLE, action), strSearch)
    End Function
End Class
