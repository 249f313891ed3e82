''' <summary>
''' The procedure and table names of PayVacation, reached by their bare names.
''' </summary>
Public Module PayVacationConstants
    ''' <summary>
    ''' Every value in this module starts with "PayVacation_", but the rest need not follow the
    ''' constant's name. This one holds "PayVacation_GetByEmployeeIDYear", with the underscores of
    ''' its name dropped.
    ''' </summary>
    Public Const SQL_Get_PayVacation_ByEmployeeID_Year As String = "PayVacation_GetByEmployeeIDYear"
    Public Const SQL_PayVacation_DEL As String = "PayVacation_Delete"
    Public Const SQL_PayVacation_GET As String = "PayVacation_GetList"
    Public Const SQL_PayVacation_GET_ByKey As String = "PayVacation_GetByKey"
    Public Const SQL_PayVacation_INS As String = "PayVacation_Insert"
    Public Const SQL_PayVacation_List_ByYear_SalaryTypeID As String = "PayVacation_ListByYearSalaryTypeID"
    Public Const SQL_PayVacation_List_NewPayVacation As String = "PayVacation_ListNewPayVacation"
    Public Const SQL_PayVacation_SAV As String = "PayVacation_Save"
    Public Const SQL_PayVacation_UPD As String = "PayVacation_Update"
    Public Const SQL_PayVacation_UPD_ForEmployee As String = "PayVacation_UpdateForEmployee"
    ''' <summary>
    ''' The value joins the words after the prefix with no underscores:
    ''' "UpdateStatusByYearSalaryTypeID".
    ''' </summary>
    Public Const SQL_PayVacation_UPD_Status_ByYear_SalaryTypeID As String = "PayVacation_UpdateStatusByYearSalaryTypeID"
    ''' <summary>
    ''' This is the same text as the private TABLE in PayVacationDataAccess.
    ''' </summary>
    Public Const TN_PayVacation As String = "PayVacation"
End Module
