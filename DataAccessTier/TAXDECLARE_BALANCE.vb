''' <summary>
''' The actions, parameter and table names that the business tier hands to the data access classes.
''' </summary>
Public Class TAXDECLARE_BALANCE
    Public Const DELETE_BY_ID As String = "DeleteByID"
    Public Const LIST_BY_MONTH_YEAR As String = "ListByMonthYear"
    Public Const PARAM_ID As String = "@ID"
    Public Const PARAM_MONTH As String = "@Month"
    Public Const PARAM_NEWID As String = "@NewID"
    Public Const PARAM_YEAR As String = "@Year"
    Public Const TABLE_NAME As String = "TaxDeclareReport_balance"
    Public Const UPDATE_ID_BY_MONTH_YEAR As String = "UpdateIDByMonthYear"
End Class
