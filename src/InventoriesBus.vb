' Wraps InventoriesDataAccess for stock rows identified by store, product and year. The whole list
' comes back as an ArrayList, a Hashtable with a composite string key, or a named DataTable; the
' per-store list and the two searches take a store and a year and return an empty DataTable rather
' than Nothing when there is no result. Writes discard the data-access result and return 1. The
' action name and filter entity are ThreadStatic, so each thread keeps its own copy.
Imports System.Data.SqlClient
Imports DataAccessTier
Imports EntityTier
Public Class InventoriesBus
    <ThreadStatic()> Private Shared _inventoriesEntity As InventoriesEntity
    <ThreadStatic()> Private Shared _actionName As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim list As New ArrayList
        _actionName = "getList"
        ' Nothing as the entity means no filter; Tables(0) is indexed without a count check.
        Dim ds As DataSet = InventoriesDataAccess.GetAction(_actionName, Nothing)
        If Not (ds Is Nothing) Then
            Dim _row As DataRow
            Dim _item As InventoriesEntity
            For Each _row In ds.Tables(0).Rows
                _item = New InventoriesEntity(_row)
                list.Add(_item)
            Next
        End If
        Return list
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim list As New Hashtable
        _actionName = "getList"
        Dim ds As DataSet = InventoriesDataAccess.GetAction("getList", Nothing)
        If Not (ds Is Nothing) Then
            Dim _row As DataRow
            Dim _item As InventoriesEntity
            For Each _row In ds.Tables(0).Rows
                _item = New InventoriesEntity(_row)
                ' The key is the upper-cased StoreID, the upper-cased ProductID and Year joined
                ' with no separator: "s1", "p2" and 2020 give "S1P22020". Upper-casing makes the
                ' two IDs match regardless of case; a Nothing StoreID or ProductID throws on
                ' ToUpper, and a repeated key makes Add throw.
                list.Add(_item.StoreID.ToUpper + _item.ProductID.ToUpper & _item.Year, _item)
            Next
        End If
        Return list
    End Function
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        _actionName = "getList"
        Dim ds As DataSet = InventoriesDataAccess.GetAction(_actionName, Nothing)
        If Not (ds Is Nothing) AndAlso (ds.Tables.Count > 0) Then
            dt = ds.Tables(0)
            ' The DataSet's own table is renamed and returned; with no result, an empty unnamed
            ' DataTable is returned.
            dt.TableName = "Inventories"
            Return dt
        Else : Return dt
        End If
    End Function
    Public Shared Function GetItemByKey(ByVal StoreID As String, ByVal ProductID As String, ByVal year As Integer) As InventoriesEntity
        _inventoriesEntity = New InventoriesEntity
        _inventoriesEntity.StoreID = StoreID
        _inventoriesEntity.ProductID = ProductID
        _inventoriesEntity.Year = year
        ' The entity carries all three key parts as the filter. Tables(0) is read without a count
        ' check, and only the first row becomes the result, with Nothing when there are no rows.
        Dim ds As DataSet = InventoriesDataAccess.GetAction("getbyPrimarykey", _inventoriesEntity)
        If Not (ds Is Nothing) AndAlso (ds.Tables(0).Rows.Count > 0) Then
            Return New InventoriesEntity(ds.Tables(0).Rows(0))
        End If

        Return Nothing
    End Function
    Public Shared Function AddNew(ByVal obj As InventoriesEntity) As Integer
        _actionName = "AddNew"
        ' The result is dropped and 1 is returned unconditionally; Update, Delete and Save below
        ' do the same, so failures reach callers only as exceptions.
        InventoriesDataAccess.GetAction(_actionName, obj)
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As InventoriesEntity) As Integer
        _actionName = "Update"
        InventoriesDataAccess.GetAction(_actionName, obj)
        Return 1 'cap nhat thanh cong
    End Function
    Public Shared Function Delete(ByVal obj As InventoriesEntity) As Integer
        _actionName = "Delete"
        InventoriesDataAccess.GetAction(_actionName, obj)
        Return 1 'cap nhat thanh cong
    End Function
    Public Shared Function Save(ByVal obj As InventoriesEntity) As Integer
        _actionName = "Save"
        InventoriesDataAccess.GetAction(_actionName, obj)
        Return 1 'cap nhat thanh cong
    End Function
    Public Shared Function ListByStoreID(ByVal storeID As String, ByVal year As Integer) As DataTable
        _actionName = "ListByStoreID"
        _inventoriesEntity = New InventoriesEntity
        _inventoriesEntity.StoreID = storeID
        ' Only StoreID and Year are filled in on the filter entity; ProductID keeps its default.
        _inventoriesEntity.Year = year
        Dim ds As DataSet = InventoriesDataAccess.GetAction("ListByStoreID", _inventoriesEntity)
        If Not (ds Is Nothing) AndAlso (ds.Tables.Count > 0) Then
            Return ds.Tables(0)
        End If
        ' Returns an empty table where ListByInnerImExportID and the invoice ListDataByInvoiceID
        ' methods return Nothing.
        Return New DataTable
    End Function
    Public Shared Function SearchByProductID(ByVal storeID As String, ByVal year As Integer, ByVal strSearch As String) As DataTable
        _actionName = "SearchByProductID"
        Dim ls As New ArrayList
        ' Named parameters StoreID, Year and search carry the store, the year and the search text;
        ' how the text is matched is decided by the SearchByProductID action.
        ls.Add(New SqlParamValueEntity("StoreID", storeID))
        ls.Add(New SqlParamValueEntity("Year", year))
        ls.Add(New SqlParamValueEntity("search", strSearch))
        Dim ds As DataSet = InventoriesDataAccess.GetActionByAr("SearchByProductID", ls)
        If Not (ds Is Nothing) AndAlso (ds.Tables.Count > 0) Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
    Public Shared Function SearchByProductName(ByVal storeID As String, ByVal year As Integer, ByVal strSearch As String) As DataTable
        _actionName = "SearchByProductName"
        Dim ls As New ArrayList
        ls.Add(New SqlParamValueEntity("StoreID", storeID))
        ls.Add(New SqlParamValueEntity("Year", year))
        ls.Add(New SqlParamValueEntity("search", strSearch))
        ' Same shape as SearchByProductID and differs only in the action name, so the matching
        ' rule comes from the data-access action alone.
        Dim ds As DataSet = InventoriesDataAccess.GetActionByAr("SearchByProductName", ls)
        If Not (ds Is Nothing) AndAlso (ds.Tables.Count > 0) Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
End Class
