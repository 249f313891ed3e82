' Provides product queries and writes as shared functions over ProductDataAccess. Requests take
' one of two forms: a probe ProductEntity with one property set, passed to GetAction, or a list of
' named SqlParamValueEntity values, passed to GetActionByAr. Results come back as ArrayLists of
' ProductEntity, as DataTables, or as a yes/no answer. Many filters exist in both a list form and
' a table form that share one SQL constant and identical parameters. Thread-static fields hold the
' current statement and probe per thread, so concurrent callers do not overwrite each other.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports DataAccessTier
Imports EntityTier

Public Class ProductBus
    ''' <summary>
    ''' One of each per thread. Each method overwrites _pobj or _sql, so they only ever hold
    ''' the thread's latest request.
    ''' </summary>
    <ThreadStatic()> Private Shared _pobj As ProductEntity
    ''' <summary>
    ''' The String.Empty initializer applies only on the thread that initializes the class; on other
    ''' threads _sql starts as Nothing, and every function assigns it before use.
    ''' </summary>
    <ThreadStatic()> Private Shared _sql As String = String.Empty
#Region "Standard Function"

    Public Shared Function GetListArr() As ArrayList
        Dim listobj As New ArrayList
        _sql = SQL_Product_GET
        Dim dsResult As DataSet = ProductDataAccess.GetAction(_sql, Nothing)
        If Not dsResult Is Nothing Then
            ' Any non-null DataSet must hold a table, or Tables(0) throws; zero rows give an empty
            ' list.
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New ProductEntity(dr)
                listobj.Add(obj)
            Next
        End If
        Return listobj
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim table As New DataTable
        _sql = SQL_Product_GET
        Dim ds As DataSet = ProductDataAccess.GetAction(_sql, Nothing)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            ' This table is renamed to TN_Product; the filtered table functions further down
            ' return theirs under whatever name the data tier set.
            table.TableName = TN_Product
            Return table
        End If
        Return table
    End Function


    Public Shared Function GetListHash() As Hashtable
        Dim hash As New Hashtable
        _sql = SQL_Product_GET
        Dim dsResult As DataSet = ProductDataAccess.GetAction(SQL_Product_GET, Nothing)
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New ProductEntity(dr)
                ' Rows with IDs "P1" and "P2" give a two-entry table, but a repeated "P1" makes
                ' Hashtable.Add throw, so product IDs in the result must be unique.
                hash.Add(obj.ID, obj)
            Next
        End If
        Return hash
    End Function

    Public Shared Function GetItemByKey(ByVal ID As String) As ProductEntity
        _pobj = New ProductEntity
        _pobj.ID = ID
        ' The probe passes just ID; the first returned row wins, and no DataSet or no rows gives
        ' Nothing.
        Dim ds As DataSet = ProductDataAccess.GetAction(SQL_Product_GET_ByKey, _pobj)
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New ProductEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(ByVal obj As ProductEntity) As Integer
        _sql = SQL_Product_INS
        ProductDataAccess.GetAction(_sql, obj)
        ' Returns 1 regardless of rows affected; the DataSet from GetAction is discarded, as in
        ' Update, Save and Delete.
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As ProductEntity) As Integer
        _sql = SQL_Product_UPD
        ProductDataAccess.GetAction(_sql, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As ProductEntity) As Integer
        _sql = SQL_Product_SAV
        ProductDataAccess.GetAction(_sql, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As ProductEntity) As Integer
        _sql = SQL_Product_DEL
        ProductDataAccess.GetAction(_sql, obj)
        Return 1
    End Function


#End Region

    Public Shared Function isExist(ByVal ID As String) As Boolean
        ' Loads every product to answer one membership test; a Nothing ID makes
        ' Hashtable.ContainsKey throw.
        If GetListHash.ContainsKey(ID) Then Return True
        Return False
    End Function

    Public Shared Function IsProductOutsideTrack(ByVal ID As String) As Boolean
        _sql = SQL_Product_IsOutsideTrackProduct
        Dim _arr As New ArrayList
        ' Only @ID is sent; the statement alone decides which products count as outside-track.
        _arr.Add(New SqlParamValueEntity("@ID", ID))
        Dim dsResult As DataSet = ProductDataAccess.GetActionByAr(_sql, _arr)
        If Not dsResult Is Nothing Then
            ' Any returned row means yes: 1 row or 5 rows both give True, while 0 rows or a
            ' Nothing DataSet give False.
            If dsResult.Tables(0).Rows.Count > 0 Then Return True
            Return False
        End If
        Return False
    End Function

#Region "Not use"
    Public Shared Function SearchByID(ByVal ID As String) As ArrayList
        Dim listobj As New ArrayList
        _sql = SQL_Product_SearchByID
        _pobj = New ProductEntity
        _pobj.ID = ID
        ' Probe-entity lookup with only ID set; results keep the row order of the query.
        Dim dsResult As DataSet = ProductDataAccess.GetAction(_sql, _pobj)
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New ProductEntity(dr)
                listobj.Add(obj)
            Next
        End If
        Return listobj

    End Function

    Public Shared Function SearchByName(ByVal name As String) As ArrayList
        Dim listobj As New ArrayList
        _sql = SQL_Product_SearchByName
        _pobj = New ProductEntity
        ' Same as SearchByID, but Name is the single probe value and ID is left unset.
        _pobj.Name = name
        Dim dsResult As DataSet = ProductDataAccess.GetAction(_sql, _pobj)
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New ProductEntity(dr)
                listobj.Add(obj)
            Next
        End If
        Return listobj

    End Function

#End Region

#Region "Product_pagination"
    Public Shared Function ListDataByCategoryID(ByVal CategoryID As String) As ArrayList
        Dim listobj As New ArrayList
        _sql = SQL_Product_ListByCategoryID
        _pobj = New ProductEntity
        ' CategoryID is the only probe field; every returned row becomes one ProductEntity, in
        ' query order.
        _pobj.CategoryID = CategoryID
        Dim dsResult As DataSet = ProductDataAccess.GetAction(_sql, _pobj)
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New ProductEntity(dr)
                listobj.Add(obj)
            Next
        End If
        Return listobj
    End Function

    Public Shared Function ListByType_OutsideTrack(ByVal Type As Integer, ByVal outsideTrack As Boolean) As ArrayList
        Dim listobj As New ArrayList
        _sql = SQL_Product_ListByType_OutsideTrack
        Dim _arr As New ArrayList
        ' Both values go by name, so "@Type" and "@OutsideTrack" must match the parameters of the
        ' statement.
        _arr.Add(New SqlParamValueEntity("@Type", Type))
        _arr.Add(New SqlParamValueEntity("@OutsideTrack", outsideTrack))
        Dim dsResult As DataSet = ProductDataAccess.GetActionByAr(_sql, _arr)
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New ProductEntity(dr)
                listobj.Add(obj)
            Next
        End If
        Return listobj
    End Function

    ''' <summary>
    ''' Table twin of ListByType_OutsideTrack, with the same statement and parameters, but the rows
    ''' stay in a DataTable and are not renamed.
    ''' </summary>
    Public Shared Function ListTableByType_OutsideTrack(ByVal Type As Integer, ByVal outsideTrack As Boolean) As DataTable
        _sql = SQL_Product_ListByType_OutsideTrack
        Dim _arr As New ArrayList
        _arr.Add(New SqlParamValueEntity("@Type", Type))
        _arr.Add(New SqlParamValueEntity("@OutsideTrack", outsideTrack))
        Dim ds As DataSet = ProductDataAccess.GetActionByAr(_sql, _arr)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            ' Returns the DataSet's own first table, not a copy, so changes made by the caller
            ' show in that DataSet.
            Return ds.Tables(0)
        End If
        ' No DataSet or no tables gives an empty, column-less DataTable rather than Nothing.
        Return New DataTable
    End Function


    Public Shared Function ListTableByExcludeType_OutsideTrack(ByVal Type As Integer, ByVal outsideTrack As Boolean) As DataTable
        ' The list is built before _sql is set; the order has no effect because both are only read
        ' by the call below.
        Dim _arr As New ArrayList
        _sql = SQL_Product_ListByExcludeType_OutsideTrack
        _arr.Add(New SqlParamValueEntity("@Type", Type))
        _arr.Add(New SqlParamValueEntity("@OutsideTrack", outsideTrack))
        ' Same parameters as ListTableByType_OutsideTrack; only the SQL constant differs, and it
        ' decides how the type is excluded.
        Dim ds As DataSet = ProductDataAccess.GetActionByAr(_sql, _arr)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    Public Shared Function SearchByID_Type_OutsideTrack(ByVal ID As String, ByVal type As Integer, ByVal outsideTrack As Boolean) As ArrayList
        Dim listobj As New ArrayList
        _sql = SQL_Product_SearchByID_Type_OutsideTrack
        Dim _arr As New ArrayList
        ' Three named values narrow by ID, type and outside-track flag together.
        _arr.Add(New SqlParamValueEntity("@ID", ID))
        _arr.Add(New SqlParamValueEntity("@Type", type))
        _arr.Add(New SqlParamValueEntity("@OutsideTrack", outsideTrack))
        Dim dsResult As DataSet = ProductDataAccess.GetActionByAr(_sql, _arr)
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New ProductEntity(dr)
                listobj.Add(obj)
            Next
        End If
        Return listobj
    End Function

    Public Shared Function SearchByName_Type_OutsideTrack(ByVal name As String, ByVal type As Integer, ByVal outsideTrack As Boolean) As ArrayList
        Dim listobj As New ArrayList
        _sql = SQL_Product_SearchByName_Type_OutsideTrack
        Dim _arr As New ArrayList
        ' Name replaces ID as the search value; type and flag go in exactly as in the ID form.
        _arr.Add(New SqlParamValueEntity("@Name", name))
        _arr.Add(New SqlParamValueEntity("@Type", type))
        _arr.Add(New SqlParamValueEntity("@OutsideTrack", outsideTrack))
        Dim dsResult As DataSet = ProductDataAccess.GetActionByAr(_sql, _arr)
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New ProductEntity(dr)
                listobj.Add(obj)
            Next
        End If
        Return listobj
    End Function

    Public Shared Function SearchTableByID_Type_OutsideTrack(ByVal ID As String, ByVal type As Integer, ByVal outsideTrack As Boolean) As DataTable
        ' Reuses the statement of SearchByID_Type_OutsideTrack but returns the first table itself
        ' instead of building entities.
        _sql = SQL_Product_SearchByID_Type_OutsideTrack
        Dim _arr As New ArrayList
        _arr.Add(New SqlParamValueEntity("@ID", ID))
        _arr.Add(New SqlParamValueEntity("@Type", type))
        _arr.Add(New SqlParamValueEntity("@OutsideTrack", outsideTrack))
        Dim ds As DataSet = ProductDataAccess.GetActionByAr(_sql, _arr)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    Public Shared Function SearchTableByName_Type_OutsideTrack(ByVal name As String, ByVal type As Integer, ByVal outsideTrack As Boolean) As DataTable
        ' Table form of SearchByName_Type_OutsideTrack; it gives an empty DataTable when nothing
        ' comes back.
        _sql = SQL_Product_SearchByName_Type_OutsideTrack
        Dim _arr As New ArrayList
        _arr.Add(New SqlParamValueEntity("@Name", name))
        _arr.Add(New SqlParamValueEntity("@Type", type))
        _arr.Add(New SqlParamValueEntity("@OutsideTrack", outsideTrack))
        Dim ds As DataSet = ProductDataAccess.GetActionByAr(_sql, _arr)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
#End Region

    Public Shared Function SearchByID_OutsideTrack(ByVal ID As String, ByVal outsideTrack As Boolean) As ArrayList
        Dim listobj As New ArrayList
        _sql = SQL_Product_SearchByID_OutsideTrack
        Dim _arr As New ArrayList
        ' Drops the type filter, so only ID and the outside-track flag are sent.
        _arr.Add(New SqlParamValueEntity("@ID", ID))
        _arr.Add(New SqlParamValueEntity("@OutsideTrack", outsideTrack))
        Dim dsResult As DataSet = ProductDataAccess.GetActionByAr(_sql, _arr)
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New ProductEntity(dr)
                listobj.Add(obj)
            Next
        End If
        Return listobj
    End Function
    Public Shared Function SearchTableByID_OutsideTrack(ByVal ID As String, ByVal outsideTrack As Boolean) As DataTable
        ' Table form of SearchByID_OutsideTrack, with the same statement and parameters.
        _sql = SQL_Product_SearchByID_OutsideTrack
        Dim _arr As New ArrayList
        _arr.Add(New SqlParamValueEntity("@ID", ID))
        _arr.Add(New SqlParamValueEntity("@OutsideTrack", outsideTrack))
        Dim ds As DataSet = ProductDataAccess.GetActionByAr(_sql, _arr)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    Public Shared Function SearchByName_OutsideTrack(ByVal name As String, ByVal outsideTrack As Boolean) As ArrayList
        Dim listobj As New ArrayList
        _sql = SQL_Product_SearchByName_OutsideTrack
        Dim _arr As New ArrayList
        ' Name and flag only, mirroring SearchByID_OutsideTrack with Name as the search value.
        _arr.Add(New SqlParamValueEntity("@Name", name))
        _arr.Add(New SqlParamValueEntity("@OutsideTrack", outsideTrack))
        Dim dsResult As DataSet = ProductDataAccess.GetActionByAr(_sql, _arr)
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New ProductEntity(dr)
                listobj.Add(obj)
            Next
        End If
        Return listobj
    End Function
    Public Shared Function SearchTableByName_OutsideTrack(ByVal name As String, ByVal outsideTrack As Boolean) As DataTable
        ' Table form of SearchByName_OutsideTrack; it returns the DataSet's first table or an
        ' empty one.
        _sql = SQL_Product_SearchByName_OutsideTrack
        Dim _arr As New ArrayList
        _arr.Add(New SqlParamValueEntity("@Name", name))
        _arr.Add(New SqlParamValueEntity("@OutsideTrack", outsideTrack))
        Dim ds As DataSet = ProductDataAccess.GetActionByAr(_sql, _arr)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    Public Shared Function ListByOutsideTrack(ByVal outsideTrack As Boolean) As ArrayList
        Dim listobj As New ArrayList
        _sql = SQL_Product_ListByOutsideTrack
        Dim _arr As New ArrayList
        ' Single-parameter filter: only the outside-track flag is sent, and every row the
        ' statement returns for it becomes a ProductEntity.
        _arr.Add(New SqlParamValueEntity("@OutsideTrack", outsideTrack))
        Dim dsResult As DataSet = ProductDataAccess.GetActionByAr(_sql, _arr)
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New ProductEntity(dr)
                listobj.Add(obj)
            Next
        End If
        Return listobj
    End Function

    Public Shared Function ListTableByOutsideTrack(ByVal outsideTrack As Boolean) As DataTable
        ' Table form of ListByOutsideTrack; the table is not renamed, and an empty DataTable is
        ' returned when nothing comes back.
        _sql = SQL_Product_ListByOutsideTrack
        Dim _arr As New ArrayList
        _arr.Add(New SqlParamValueEntity("@OutsideTrack", outsideTrack))
        Dim ds As DataSet = ProductDataAccess.GetActionByAr(_sql, _arr)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

End Class
