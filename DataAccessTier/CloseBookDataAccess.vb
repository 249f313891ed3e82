''' <summary>
''' Runs the procedures of CloseBook.
''' </summary>
Public Class CloseBookDataAccess
    Private Const TABLE As String = "CloseBook"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As CloseBookEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
