''' <summary>
''' Runs the procedures of VendorType.
''' </summary>
Public Class VendorTypeDataAccess
    Private Const TABLE As String = "VendorType"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As VendorTypeEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
