''' <summary>
''' The actions, parameter and table names that the business tier hands to the data access classes.
''' </summary>
Public Class TETBONUS
    Public Const LIST_BY_YEAR_SALARYTYPEID As String = "ListByYearSalaryTypeID"
    Public Const LIST_NEW_TETBONUS As String = "ListNewTetBonus"
    Public Const PARAM_SALARY_TYPE_ID As String = "@SalaryTypeID"
    Public Const PARAM_STATUS As String = "@Status"
    Public Const PARAM_TO_DATE As String = "@ToDate"
    Public Const PARAM_YEAR As String = "@Year"
    Public Const SELECT_BYEMPLOYEEID_YEAR As String = "SelectByEmployeeIDYear"
    Public Const TABLE_NAME As String = "TetBonus"
    Public Const UPDATE_FOR_EMPLOYEE As String = "UpdateForEmployee"
    Public Const UPDATE_STATUS_BY_YEAR_SALARYTYPEID As String = "UpdateStatusByYearSalaryTypeID"
End Class
