''' <summary>
''' The procedure and table names of Detail1, reached by their bare names.
''' </summary>
Public Module Detail1Constants
    Public Const _GetCustomerVendorByID As String = "Detail1_GetCustomerVendorByID"
    Public Const _Get_Detail1_by_key_in_customer_or_vendor As String = "Detail1_GetByKeyInCustomerOrVendor"
    Public Const _Get_Detail1_list_by_ObjectGroupID As String = "Detail1_GetListByObjectGroupID"
    Public Const _Get_Detail1_list_not_hide_3_years As String = "Detail1_GetListNotHide3Years"
    Public Const _Get_Detail1_list_search_by_taxCode As String = "Detail1_GetListSearchByTaxCode"
    Public Const _get_Detail1_list_search_by_id_exist_in_Detail3 As String = "Detail1_GetListSearchByIDExistInDetail3"
    Public Const _get_Detail1_list_search_by_id_not_exist_in_Detail3 As String = "Detail1_GetListSearchByIDNotExistInDetail3"
    Public Const _get_Detail1_list_search_by_name_exist_in_Detail3 As String = "Detail1_GetListSearchByNameExistInDetail3"
    Public Const _get_Detail1_list_search_by_name_not_exist_in_Detail3 As String = "Detail1_GetListSearchByNameNotExistInDetail3"
    Public Const _get_Detail1_not_exist_in_Detail3 As String = "Detail1_GetNotExistInDetail3"
End Module
