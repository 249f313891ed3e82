''' <summary>
''' The procedure and table names of Detail1, reached by their bare names. "Detail3" in the names
''' is the account's own list of Detail1 objects, AccDt1. The list by group runs the same
''' procedure as Detail1Bus.ListDataFilter.
''' </summary>
Public Module Detail1Constants
    Public Const _GetCustomerVendorByID As String = "Detail1_GetCustomerVendorByID"
    Public Const _Get_Detail1_by_key_in_customer_or_vendor As String = "Detail1_GetByKeyInCustomerOrVendor"
    Public Const _Get_Detail1_list_by_ObjectGroupID As String = "sp_accounts_objectgroup"
    Public Const _Get_Detail1_list_not_hide_3_years As String = "Detail1_GetListNotHidden"
    Public Const _Get_Detail1_list_search_by_taxCode As String = "Detail1_GetListSearchByTaxCode"
    Public Const _get_Detail1_list_search_by_id_exist_in_Detail3 As String = "Detail1_SearchByIDInAccDt1"
    Public Const _get_Detail1_list_search_by_id_not_exist_in_Detail3 As String = "Detail1_SearchByIDNotInAccDt1"
    Public Const _get_Detail1_list_search_by_name_exist_in_Detail3 As String = "Detail1_SearchByNameInAccDt1"
    Public Const _get_Detail1_list_search_by_name_not_exist_in_Detail3 As String = "Detail1_SearchByNameNotInAccDt1"
    Public Const _get_Detail1_not_exist_in_Detail3 As String = "Detail1_GetListNotInAccDt1"
End Module
