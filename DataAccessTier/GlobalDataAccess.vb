''' <summary>
''' Runs the procedures that GlobalBus names. GetAction pairs the names and the values by
''' position.
''' </summary>
Public Class GlobalDataAccess
    Public Shared Function GetAction(ByVal proc As String, ByVal names() As String, ByVal values() As Object) As DataSet
        Dim list As New List(Of SqlParamValueEntity)
        If names IsNot Nothing Then
            For i As Integer = 0 To names.Length - 1
                list.Add(New SqlParamValueEntity(names(i), values(i)))
            Next
        End If
        Return DbHelper.RunList(DbHelper.ProcName(Nothing, proc), list)
    End Function

    Public Shared Function GetActionByAr(ByVal proc As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(Nothing, proc), list)
    End Function
End Class
