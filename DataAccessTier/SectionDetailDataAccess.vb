''' <summary>
''' Runs the procedures of SectionDetail.
''' </summary>
Public Class SectionDetailDataAccess
    Private Const TABLE As String = "SectionDetail"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As SectionDetailEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class
