''' <summary>
''' Runs the procedures of FixedAsset.
''' </summary>
Public Class FixedAssetDataAccess
    Private Const TABLE As String = "FixedAsset"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As FixedAssetEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
