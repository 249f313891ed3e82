''' <summary>
''' Runs the procedures of Categories.
''' </summary>
Public Class CategoriesDataAccess
    Private Const TABLE As String = "Categories"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As CategoriesEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
