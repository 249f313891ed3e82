''' <summary>
''' The actions, parameter and table names that the business tier hands to the data access classes.
''' </summary>
Public Class TAXDECLAREREPORT
    Public Const PARAM_ID As String = "@ID"
    Public Const PARAM_NEWID As String = "@NewID"
    Public Const TABLE_NAME As String = "TaxDeclareReport"
    Public Const UPDATE_ID_BY_MONTH_YEAR As String = "UpdateIDByMonthYear"
End Class
