''' <summary>
''' Runs the procedures of TaxDeclareReport.
''' </summary>
Public Class TaxDeclareReportDataAccess
    ''' <summary>
    ''' Same text as TAXDECLAREREPORT.TABLE_NAME, but it is a separate constant, so keep both in
    ''' step if the table is renamed.
    ''' </summary>
    Private Const TABLE As String = "TaxDeclareReport"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As TaxDeclareReportEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' Takes the values as an IEnumerable instead of a TaxDeclareReportEntity.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
