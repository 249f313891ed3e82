''' <summary>
''' The procedure and table names of Product, reached by their bare names.
''' </summary>
Public Module ProductConstants
    ''' <summary>
    ''' Every value here is "Product_" followed by an action. Where a constant's name holds further
    ''' underscores, the value joins those words, so "_OutsideTrack" becomes "OutsideTrack".
    ''' </summary>
    Public Const SQL_Product_DEL As String = "Product_Delete"
    Public Const SQL_Product_GET As String = "Product_GetList"
    Public Const SQL_Product_GET_ByKey As String = "Product_GetByKey"
    Public Const SQL_Product_INS As String = "Product_Insert"
    Public Const SQL_Product_IsOutsideTrackProduct As String = "Product_IsOutsideTrackProduct"
    Public Const SQL_Product_ListByCategoryID As String = "Product_ListByCategoryID"
    Public Const SQL_Product_ListByExcludeType_OutsideTrack As String = "Product_ListByExcludeTypeOutsideTrack"
    Public Const SQL_Product_ListByOutsideTrack As String = "Product_ListByOutsideTrack"
    Public Const SQL_Product_ListByType_OutsideTrack As String = "Product_ListByTypeOutsideTrack"
    Public Const SQL_Product_SAV As String = "Product_Save"
    ''' <summary>
    ''' "Product_" &amp; SQ.SearchByID gives exactly this value, "Product_SearchByID". The same
    ''' holds for SQ.SearchByName and SQ.Update.
    ''' </summary>
    Public Const SQL_Product_SearchByID As String = "Product_SearchByID"
    Public Const SQL_Product_SearchByID_OutsideTrack As String = "Product_SearchByIDOutsideTrack"
    ''' <summary>
    ''' The constant's name has two more underscores than its value
    ''' "Product_SearchByIDTypeOutsideTrack", so search by value, not by name.
    ''' </summary>
    Public Const SQL_Product_SearchByID_Type_OutsideTrack As String = "Product_SearchByIDTypeOutsideTrack"
    Public Const SQL_Product_SearchByName As String = "Product_SearchByName"
    Public Const SQL_Product_SearchByName_OutsideTrack As String = "Product_SearchByNameOutsideTrack"
    Public Const SQL_Product_SearchByName_Type_OutsideTrack As String = "Product_SearchByNameTypeOutsideTrack"
    Public Const SQL_Product_UPD As String = "Product_Update"
    ''' <summary>
    ''' This is the same text as the private TABLE in ProductDataAccess.
    ''' </summary>
    Public Const TN_Product As String = "Product"
End Module
