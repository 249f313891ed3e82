''' <summary>
''' Runs the procedures of CheckKeepBussinessAccount.
''' </summary>
Public Class CheckKeepBussinessAccountDataAccess
    ''' <summary>
    ''' Goes before actions that lack '_'.
    ''' </summary>
    Private Const TABLE As String = "CheckKeepBussinessAccount"

    ''' <summary>
    ''' Only list items named like a parameter reach it; any others are ignored.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
