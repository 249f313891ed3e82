''' <summary>
''' The actions, parameter and table names that the business tier hands to the data access classes.
''' </summary>
Public Class AppConstants
    ''' <summary>
    ''' Table names go in front of a plain action through ProcName. Their own '_', as in
    ''' User_Branch, never stops that prefix, since only the action is checked.
    ''' </summary>
    Public Const DB_TABLE_AppUser As String = "AppUser"
    Public Const DB_TABLE_Tool_Entries As String = "ToolEntries"
    Public Const DB_TABLE_USE_CASE_GOODS_AND_SERVICES As String = "UseCaseGoodsAndService"
    Public Const DB_TABLE_User_Branch As String = "User_Branch"
    Public Const DB_TABLE_Vendor_Type As String = "VendorType"
    Public Const DB_TABLE_WIP As String = "Wip"
    ''' <summary>
    ''' These actions hold no '_' or '.', so ProcName puts the table in front: DeleteByKey of table
    ''' Wip runs Wip_DeleteByKey.
    ''' </summary>
    Public Const DELETE_BY_KEY As String = "DeleteByKey"
    Public Const DELETE_BY_MONTH_YEAR As String = "DeleteByMonthYear"
    Public Const DELETE_BY_User_Branch As String = "DeleteByUserBranch"
    Public Const INSERT_NEW As String = "InsertNew"
    Public Const PARAM_BRANCH_ID As String = "@BranchID"
    Public Const PARAM_MONTH As String = "@Month"
    Public Const PARAM_USER_ID As String = "@UserID"
    Public Const PARAM_YEAR As String = "@Year"
    Public Const SAVE_INSERT_UPDATE As String = "SaveInsertUpdate"
    Public Const SELECT_ALL As String = "SelectAll"
    Public Const SELECT_BY_BRANCH As String = "SelectByBranch"
    Public Const SELECT_BY_KEY As String = "SelectByKey"
    Public Const SELECT_BY_KEY_1 As String = "SelectByKey1"
    Public Const SELECT_BY_KEY_PASS As String = "SelectByKeyPass"
    Public Const SELECT_BY_MONTH_YEAR As String = "SelectByMonthYear"
    Public Const SELECT_BY_User_Branch As String = "SelectByUserBranch"
    Public Const SELECT_User_PRIMARY As String = "SelectUserPrimary"
    Public Const UPDATE_BY_KEY As String = "UpdateByKey"
End Class
