' Business logic for Detail1 customer and vendor records. Each shared function sets a stored
' procedure name and calls Detail1DataAccess with one of three inputs: Nothing, a probe
' Detail1Entity with a single filter property set, or an ArrayList of named SqlParamValueEntity
' values. It then turns the first table of the returned DataSet into an ArrayList of entities, a
' Hashtable keyed by ID, a DataTable, or one entity. A Nothing DataSet gives an empty result or
' Nothing instead of an exception. The insert, update, save and delete functions forward the
' caller's entity unchanged and report 1 without looking at the outcome.
Imports EntityTier
Imports DataAccessTier


''' <summary>
''' Class xử lý logic của đối tượng Detail1
''' </summary>
Public Class Detail1Bus

#Region "Private member vars"

    ''' <summary>
    ''' One per thread, rebuilt by every lookup or search before it is passed to the
    ''' data layer, so its contents only matter during the call that just set it.
    ''' </summary>
    <ThreadStatic()> Private Shared _detail1Entity As Detail1Entity
    ''' <summary>
    ''' Holds the stored procedure name for the call in progress. Every function that uses it
    ''' assigns it before calling the data layer, so a name left over from an earlier call is never
    ''' sent. Because it is ThreadStatic, calls on different threads do not overwrite each other's
    ''' name.
    ''' </summary>
    <ThreadStatic()> Private Shared Key As String = [String].Empty
#End Region

#Region "Constructors"
#End Region

#Region "Methods"

#Region "Get list methods"

    ''' <summary>
    ''' Hàm lấy danh sách : trả về arraylist
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetListArr() As ArrayList
        ' Starts empty, so a Nothing DataSet returns an empty list. A DataSet that is not Nothing
        ' is assumed to hold at least one table, because Tables(0) is read without a count check.
        Dim arr As New ArrayList
        Key = "sp_GetCustomer_Vendor"
        Dim ds As DataSet = Detail1DataAccess.GetAction(Key, Nothing)
        If (Not ds Is Nothing) Then
            For Each dr As DataRow In ds.Tables(0).Rows
                ' Each row becomes one entity through the DataRow constructor, and the list keeps
                ' the row order the procedure returns.
                Dim obj As Detail1Entity = New Detail1Entity(dr)
                arr.Add(obj)
            Next
        End If
        Return arr
    End Function
    ''' <summary>
    ''' Hàm lấy danh sách: trả về datatable
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetListTable() As DataTable
        ' Returned unchanged when nothing usable comes back, so callers get an empty table with no
        ' columns rather than Nothing.
        Dim dt As DataTable = New DataTable
        Key = "sp_GetCustomer_Vendor"
        Dim ds As DataSet = Detail1DataAccess.GetAction(Key, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            ' The returned table always carries the name tbl_Detail1, whatever name the data layer
            ' gave it. ListTableInCustomerOrVendor does not rename its table.
            dt.TableName = "tbl_Detail1"
            Return dt
        Else : Return dt
        End If
    End Function
    ''' <summary>
    ''' Hàm lấy danh sach: trả về hashtable
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetListHash() As Hashtable
        Dim hash As Hashtable = New Hashtable
        Key = "sp_GetCustomer_Vendor"
        ' The procedure name is passed as a literal here, so this call does not depend on the
        ' value just put in Key.
        Dim ds As DataSet = Detail1DataAccess.GetAction("sp_GetCustomer_Vendor", Nothing)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As Detail1Entity = New Detail1Entity(dr)
                ' Hashtable.Add throws ArgumentException on a repeated key, so the whole load
                ' fails if the procedure returns the same ID twice. For example, two rows with ID
                ' C001 abort the load. A Nothing ID also throws.
                hash.Add(obj.ID, obj)
            Next
        End If
        Return hash
    End Function

    ''' <summary>
    ''' lấy co Customer cò vendor theo ID
    ''' </summary>
    ''' <param name="ID"></param>
    ''' <returns></returns>
    Public Shared Function GetItemByID(ByVal ID As String) As Detail1Entity
        ' A fresh probe carries only the ID as the filter, and its other properties keep their
        ' constructor defaults.
        _detail1Entity = New Detail1Entity()
        _detail1Entity.ID = ID
        Dim ds As DataSet = Detail1DataAccess.GetAction(_GetCustomerVendorByID, _detail1Entity)
        If ds IsNot Nothing Then
            ' Only the first row is turned into an entity, so when several rows match, the later
            ' ones are dropped. No rows, or a Nothing DataSet, gives Nothing.
            If ds.Tables(0).Rows.Count > 0 Then
                Return New Detail1Entity(ds.Tables(0).Rows(0))
            End If
        End If
        Return Nothing
    End Function


    ''' <summary>
    '''  Lấy danh sách Detail1 dựa vào key trong bảng customer or vendor theo ID
    ''' </summary>
    ''' <param name="ID"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Hàm GetItemByKeyInCustomerOrVendor
    ''' </remarks>
    Public Shared Function GetItemByKeyInCustomerOrVendor(ByVal ID As String) As Detail1Entity
        ' Uses the same probe and first-row pattern as GetItemByID but a different procedure name,
        ' so which row matches the ID is decided by that procedure.
        _detail1Entity = New Detail1Entity()
        _detail1Entity.ID = ID
        Dim ds As DataSet = Detail1DataAccess.GetAction(_Get_Detail1_by_key_in_customer_or_vendor, _detail1Entity)
        If ds IsNot Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return New Detail1Entity(ds.Tables(0).Rows(0))
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Hàm lấy danh sách : trả về arraylist
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ListInCustomerOrVendor() As ArrayList
        ' Calls a different procedure from GetListArr but converts rows the same way, again
        ' reading Tables(0) without a count check.
        Dim arr As New ArrayList
        Key = "sp_customervendor_list"
        Dim ds As DataSet = Detail1DataAccess.GetAction(Key, Nothing)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As Detail1Entity = New Detail1Entity(dr)
                arr.Add(obj)
            Next
        End If
        Return arr
    End Function

    ''' <summary>
    ''' Hàm lấy danh sách : trả về datatable
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ListTableInCustomerOrVendor() As DataTable
        Key = "sp_customervendor_list"
        Dim ds As DataSet = Detail1DataAccess.GetAction(Key, Nothing)

        ' Checks for both a Nothing DataSet and an empty table collection, so the new DataTable
        ' fallback covers both cases. A returned table keeps the name the data layer gave it.
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                Return ds.Tables(0)
            End If
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' hàm thực hiện kiểm tra xem ID có tồn tại
    ''' trả về true or false
    ''' </summary>
    ''' <param name="ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        ' Rebuilds the full list through GetListHash on every call, then tests the key with the
        ' Hashtable's default equality. For strings that test is exact and case-sensitive: C001 is
        ' not found when the stored ID is c001. A Nothing ID throws, and a duplicate ID in the
        ' data makes GetListHash throw before the test runs.
        If GetListHash.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function

#End Region

#Region "Insert, update, save and delete methods"

    ''' <summary>
    ''' Thêm mới Detail1
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AddNew(ByVal obj As Detail1Entity) As Integer
        ' The DataSet returned by the data layer is discarded and 1 comes back in every case. The
        ' result therefore cannot tell a caller whether a row was written; only an exception from
        ' the data layer would show a failed write.
        Key = "sp_customervendor_addnew"
        Detail1DataAccess.GetAction(Key, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As Detail1Entity) As Integer
        ' Follows the same pattern as AddNew: the whole entity goes to the update procedure, and
        ' the fixed 1 says nothing about how many rows changed.
        Key = "sp_customervendor_update"
        Detail1DataAccess.GetAction(Key, obj)
        Return 1

    End Function

    Public Shared Function Save(ByVal obj As Detail1Entity) As Integer
        ' Hands the entity to a separate save procedure. Any choice between inserting and updating
        ' is made there, and the fixed 1 does not reveal which happened.
        Key = "sp_customervendor_save"
        Detail1DataAccess.GetAction(Key, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As Detail1Entity) As Integer
        ' The whole entity is passed even though a delete may only need its key. The procedure
        ' decides which fields it reads, and the fixed 1 comes back whether or not anything was
        ' removed.
        Key = "sp_customervendor_delete"
        Detail1DataAccess.GetAction(Key, obj)
        Return 1
    End Function

#End Region

#Region "Loadding data comboBox"
    ''' <summary>
    ''' Lấy ds Customer hay Vendor theo ObjectGroupID
    ''' </summary>
    ''' <returns>trả về arraylist</returns>
    ''' <remarks>
    ''' khai báo trong store 
    ''' _get_Detail1_list_by_ObjectGroupID </remarks>
    Public Shared Function GetListByObjectGroupID(ByVal objectGroupID As Integer) As ArrayList
        Dim arr As New ArrayList
        ' The probe carries only ObjectGroupID. Because the property is an Integer, a value such
        ' as 0 is still sent and filtered on as the procedure sees fit.
        Key = _Get_Detail1_list_by_ObjectGroupID
        _detail1Entity = New Detail1Entity()
        _detail1Entity.ObjectGroupID = objectGroupID
        Dim ds As DataSet = Detail1DataAccess.GetAction(Key, _detail1Entity)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As Detail1Entity = New Detail1Entity(dr)
                arr.Add(obj)
            Next
        End If
        Return arr
    End Function
#End Region

    ''' <summary>
    ''' Hàm lấy giữ liệu đã filter
    ''' </summary>
    ''' <param name="objectGroupID">tham số nhập</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ListDataFilter(ByVal objectGroupID As Integer) As ArrayList
        Dim arr As New ArrayList
        ' Builds the same kind of probe as GetListByObjectGroupID but calls a different procedure,
        ' so the two can return different rows for the same group ID.
        Key = "sp_accounts_objectgroup"
        _detail1Entity = New Detail1Entity()
        _detail1Entity.ObjectGroupID = objectGroupID
        Dim ds As DataSet = Detail1DataAccess.GetAction(Key, _detail1Entity)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New Detail1Entity(dr)
                arr.Add(obj)
            Next
        End If
        Return arr
    End Function

    ''' <summary>
    ''' Tìm theo ID
    ''' </summary>
    ''' <param name="ID"></param>
    ''' <returns> trả về arraylist</returns>
    ''' <remarks></remarks>
    Public Shared Function SearchByID(ByVal ID As String) As ArrayList
        Dim arr As New ArrayList
        ' Returns every matching row, unlike GetItemByID, which keeps only the first.
        Key = "sp_customer_vendor_search_by_id"
        _detail1Entity = New Detail1Entity()
        _detail1Entity.ID = ID
        Dim ds As DataSet = Detail1DataAccess.GetAction(Key, _detail1Entity)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New Detail1Entity(dr)
                arr.Add(obj)
            Next
        End If
        Return arr

    End Function

    ''' <summary>
    ''' tim theo id : trả về datatable
    ''' </summary>
    ''' <param name="ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SearchTableByID(ByVal ID As String) As DataTable
        Dim ds As DataSet
        Dim dt As DataTable = New DataTable
        ' Shares its procedure with SearchByID but returns the raw first table, or an empty table
        ' with no columns when nothing comes back.
        Key = "sp_customer_vendor_search_by_id"
        _detail1Entity = New Detail1Entity()
        _detail1Entity.ID = ID
        ds = Detail1DataAccess.GetAction(Key, _detail1Entity)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            Return dt
        Else : Return dt
        End If
    End Function

    ''' <summary>
    ''' tìm theo Name : trả về arraylist
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SearchByName(ByVal name As String) As ArrayList
        Dim arr As New ArrayList
        ' The probe carries only Name; whether the match is exact or partial is decided by the
        ' procedure.
        Key = "sp_customer_vendor_search_by_name"
        _detail1Entity = New Detail1Entity()
        _detail1Entity.Name = name
        Dim ds As DataSet = Detail1DataAccess.GetAction(Key, _detail1Entity)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New Detail1Entity(dr)
                arr.Add(obj)
            Next
        End If
        Return arr
    End Function

    ''' <summary>
    '''  tìm theo name : trả về datatable
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SearchTableByName(ByVal name As String) As DataTable
        Dim ds As DataSet
        Dim dt As DataTable = New DataTable
        ' Same procedure and probe as SearchByName, returning the first table itself instead of
        ' entities, with the same empty-table fallback as SearchTableByID.
        Key = "sp_customer_vendor_search_by_name"
        _detail1Entity = New Detail1Entity()
        _detail1Entity.Name = name
        ds = Detail1DataAccess.GetAction(Key, _detail1Entity)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            Return dt
        Else : Return dt
        End If
    End Function

    ''' <summary>
    ''' Tìm theo address
    ''' </summary>
    ''' <param name="address"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SearchByAddress(ByVal address As String) As ArrayList
        Dim arr As New ArrayList
        ' The probe carries only Address, and the rows come back as entities in procedure order.
        Key = "sp_customer_vendor_search_by_address"
        _detail1Entity = New Detail1Entity()
        _detail1Entity.Address = address
        Dim ds As DataSet = Detail1DataAccess.GetAction(Key, _detail1Entity)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New Detail1Entity(dr)
                arr.Add(obj)
            Next
        End If
        Return arr

    End Function

    ''' <summary>
    ''' Tìm theo Tel
    ''' </summary>
    ''' <param name="tel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SearchByTel(ByVal tel As String) As ArrayList
        Dim arr As New ArrayList
        ' The probe carries only Tel, so every other field is ignored by this search.
        Key = "sp_customer_vendor_search_by_tel"
        _detail1Entity = New Detail1Entity()
        _detail1Entity.Tel = tel
        Dim ds As DataSet = Detail1DataAccess.GetAction(Key, _detail1Entity)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New Detail1Entity(dr)
                arr.Add(obj)
            Next
        End If
        Return arr
    End Function

    ''' <summary>
    ''' seach by TaxCode
    ''' </summary>
    ''' <param name="taxCode"></param>
    ''' <returns></returns>
    Public Shared Function SearchByTaxCode(ByVal taxCode As String) As ArrayList
        Dim arr As New ArrayList
        ' The procedure name comes from a named member rather than a literal, and the probe
        ' carries only TaxCode.
        Key = _Get_Detail1_list_search_by_taxCode
        _detail1Entity = New Detail1Entity()
        _detail1Entity.TaxCode = taxCode
        Dim ds As DataSet = Detail1DataAccess.GetAction(Key, _detail1Entity)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New Detail1Entity(dr)
                arr.Add(obj)
            Next
        End If
        Return arr
    End Function

    ''' <summary>
    ''' Lấy danh sách chưa bị ẩn
    ''' </summary>
    ''' <param name="hideYear"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ListDataNotHide(ByVal hideYear As Integer) As ArrayList
        Dim arr As New ArrayList
        ' hideYear is passed through the HideYear property unchanged; how it limits the rows is
        ' left to the procedure.
        Key = _Get_Detail1_list_not_hide_3_years
        _detail1Entity = New Detail1Entity()
        _detail1Entity.HideYear = hideYear
        Dim ds As DataSet = Detail1DataAccess.GetAction(Key, _detail1Entity)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New Detail1Entity(dr)
                arr.Add(obj)
            Next
        End If
        Return arr
    End Function


    Public Shared Function ListDataNotInAccID(ByVal AccountID As String) As ArrayList
        Dim arr As New ArrayList
        Key = _get_Detail1_not_exist_in_Detail3
        ' This function and the ones after it send named parameters through GetActionByAr instead
        ' of a probe entity. Each name, such as @accountID, must match a parameter the procedure
        ' declares.
        Dim param As New ArrayList
        param.Add(New SqlParamValueEntity("@accountID", AccountID))
        Dim ds As DataSet = Detail1DataAccess.GetActionByAr(Key, param)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New Detail1Entity(dr)
                arr.Add(obj)
            Next
        End If
        Return arr
    End Function


    Public Shared Function SearchByName_NotInAccID(ByVal name As String, ByVal AccountID As String) As ArrayList
        Dim arr As New ArrayList
        Key = _get_Detail1_list_search_by_name_not_exist_in_Detail3
        Dim param As New ArrayList
        ' Both @name and @accountID are added to the list, and their values go in exactly as the
        ' caller passed them, Nothing included.
        param.Add(New SqlParamValueEntity("@name", name))
        param.Add(New SqlParamValueEntity("@accountID", AccountID))
        Dim ds As DataSet = Detail1DataAccess.GetActionByAr(Key, param)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New Detail1Entity(dr)
                arr.Add(obj)
            Next
        End If
        Return arr
    End Function

    Public Shared Function SearchByID_NotInAccID(ByVal ID As String, ByVal AccountID As String) As ArrayList
        Dim arr As New ArrayList
        Key = _get_Detail1_list_search_by_id_not_exist_in_Detail3
        Dim param As New ArrayList
        ' Pairs @id with @accountID for the procedure named just above. Apart from the parameter
        ' names, this works like SearchByName_NotInAccID.
        param.Add(New SqlParamValueEntity("@id", ID))
        param.Add(New SqlParamValueEntity("@accountID", AccountID))
        Dim ds As DataSet = Detail1DataAccess.GetActionByAr(Key, param)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New Detail1Entity(dr)
                arr.Add(obj)
            Next
        End If
        Return arr
    End Function


    Public Shared Function SearchByName_AccID(ByVal name As String, ByVal AccountID As String) As ArrayList
        Dim arr As New ArrayList
        ' Uses the same two parameter names as SearchByName_NotInAccID but a different procedure.
        ' Callers choose between the two to get the opposite set of rows for the same account.
        Key = _get_Detail1_list_search_by_name_exist_in_Detail3
        Dim param As New ArrayList
        param.Add(New SqlParamValueEntity("@name", name))
        param.Add(New SqlParamValueEntity("@accountID", AccountID))
        Dim ds As DataSet = Detail1DataAccess.GetActionByAr(Key, param)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New Detail1Entity(dr)
                arr.Add(obj)
            Next
        End If
        Return arr
    End Function

    Public Shared Function SearchByID_AccID(ByVal ID As String, ByVal AccountID As String) As ArrayList
        Dim arr As New ArrayList
        Key = _get_Detail1_list_search_by_id_exist_in_Detail3
        Dim param As New ArrayList
        ' Sends @id and @accountID to the procedure named just above, and converts the returned
        ' rows the same way as the list functions above.
        param.Add(New SqlParamValueEntity("@id", ID))
        param.Add(New SqlParamValueEntity("@accountID", AccountID))
        Dim ds As DataSet = Detail1DataAccess.GetActionByAr(Key, param)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New Detail1Entity(dr)
                arr.Add(obj)
            Next
        End If
        Return arr
    End Function

    Public Shared Function SearchTableByName_AccID(ByVal name As String, ByVal AccountID As String) As DataTable
        ' Uses the same procedure and parameters as SearchByName_AccID but returns the first table
        ' itself instead of entities.
        Key = _get_Detail1_list_search_by_name_exist_in_Detail3
        Dim param As New ArrayList
        param.Add(New SqlParamValueEntity("@name", name))
        param.Add(New SqlParamValueEntity("@accountID", AccountID))
        Dim ds As DataSet = Detail1DataAccess.GetActionByAr(Key, param)
        ' Only Nothing is checked here, so a DataSet with no tables is assumed never to arrive.
        ' SearchTableByID checks the table count as well.
        If Not ds Is Nothing Then
            Return ds.Tables(0)
        Else
            Return New DataTable
        End If
    End Function

#End Region
End Class
