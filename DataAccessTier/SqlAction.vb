''' <summary>
''' The actions, parameter and table names that the business tier hands to the data access classes.
''' </summary>
Public Class SqlAction
    ''' <summary>
    ''' The string value, not the constant name, is what a caller passes on as the action. Renaming
    ''' a constant is harmless, but editing a value changes which procedure DbHelper.ProcName is
    ''' asked for.
    ''' </summary>
    Public Const CheckForPrintInvoice As String = "CheckForPrintInvoice"
    Public Const DELETE_BY_KEY As String = "DeleteByKey"
    Public Const GetMaxInvoice As String = "GetMaxInvoice"
    Public Const GetTaxRate As String = "GetTaxRate"
    Public Const INSERT As String = "Insert"
    Public Const ListActive As String = "ListActive"
    Public Const SAVE As String = "Save"
    Public Const SELECT_ALL As String = "SelectAll"
    Public Const SELECT_BY_KEY As String = "SelectByKey"
    Public Const SearchByID As String = "SearchByID"
    Public Const SelectAllExportProduct As String = "SelectAllExportProduct"
    Public Const SelectAllImportProduct As String = "SelectAllImportProduct"
    ''' <summary>
    ''' The value drops the underscores of the name, so SelectByDeclareItem_Month_Year gives
    ''' SelectByDeclareItemMonthYear; the two SelectByMonth_Year constants below follow the same
    ''' pattern.
    ''' </summary>
    Public Const SelectByDeclareItem_Month_Year As String = "SelectByDeclareItemMonthYear"
    Public Const SelectByInvoiceID As String = "SelectByInvoiceID"
    Public Const SelectByMonth_Year As String = "SelectByMonthYear"
    Public Const SelectByMonth_Year_InItems As String = "SelectByMonthYearInItems"
    Public Const SelectByTime As String = "SelectByTime"
    Public Const SelectParam As String = "SelectParam"
    Public Const UPDATE As String = "Update"
    Public Const UpdateStatus As String = "UpdateStatus"
End Class
