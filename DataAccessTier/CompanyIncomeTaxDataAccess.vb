''' <summary>
''' Runs the procedures of CompanyIncomeTax.
''' </summary>
Public Class CompanyIncomeTaxDataAccess
    ''' <summary>
    ''' Goes before plain actions; "Report_Year" holds '_' and runs as named, with no table in
    ''' front.
    ''' </summary>
    Private Const TABLE As String = "CompanyIncomeTax"

    ''' <summary>
    ''' Entity properties fill the parameters by name.
    ''' </summary>
    Public Shared Function GetAction(ByVal action As String, ByVal entity As CompanyIncomeTaxEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' Missing names get DBNull.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class
