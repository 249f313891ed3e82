' Wraps a link table that ties an account, a detail-1 and a detail-2 together, and turns each
' request into one AccDt1Dt2DataAccess call identified by a string key such as
' "AccDt1Dt2.GetList". Readers pass either an AccDt1Dt2Entity whose filled fields act as the
' filter, or a list of named SqlParamValueEntity values. They return the first table of the
' DataSet as a DataTable, or rebuild each row as an entity in an ArrayList or Hashtable. Writers
' pass an entity and return a fixed value. The two shared fields are per-thread scratch space that
' each method overwrites before it uses them.
Imports EntityTier, DataAccessTier
Public Class AccDt1Dt2Bus
    ''' <summary>
    ''' Thread-static, so each thread has its own copy and the String.Empty initializer does not
    ''' apply on other threads; every method that passes this key assigns it first, so its starting
    ''' value is never read.
    ''' </summary>
    <ThreadStatic()> Shared _strKey As String = String.Empty

    ''' <summary>
    ''' Per-thread scratch entity that is rebuilt with New on each use, so filter fields left over
    ''' from an earlier call never leak into the next one.
    ''' </summary>
    <ThreadStatic()> Shared _entity As AccDt1Dt2Entity
    
    ''' <summary>
    ''' Rebuilds each row of the first returned table as an AccDt1Dt2Entity; a Nothing DataSet gives
    ''' an empty list, but a non-Nothing DataSet must hold at least one table, because Tables.Count
    ''' is not checked here.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim arrObj As New ArrayList
        _strKey = "AccDt1Dt2.GetList"
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetAction(_strKey, Nothing)
        If Not (ds Is Nothing) Then
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                Dim obj As New AccDt1Dt2Entity(dr)
                arrObj.Add(obj)
            Next
        End If
        Return arrObj
    End Function
    
    ''' <summary>
    ''' Returns the DataSet's own first table renamed to "AccDt1Dt2", or a new DataTable with no
    ''' columns when nothing comes back, so callers never receive Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim tbl As New DataTable
        _strKey = "AccDt1Dt2.GetList"
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetAction(_strKey, Nothing)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            tbl = ds.Tables(0)
            tbl.TableName = "AccDt1Dt2"
            Return tbl
        End If
        Return tbl
    End Function
    
    ''' <summary>
    ''' Hashtable.Add throws ArgumentException when two rows share the same account, detail-1 and
    ''' detail-2 triple, so the whole call fails instead of keeping one of them.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim hash As New Hashtable
        _strKey = "AccDt1Dt2.GetList"
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetAction("AccDt1Dt2.GetList", Nothing)
        If Not (ds Is Nothing) Then
            Dim dr As DataRow
            ' Keyed by the account, detail-1 and detail-2 of the link, a tab between each.
            For Each dr In ds.Tables(0).Rows
                Dim obj As New AccDt1Dt2Entity(dr)
                hash.Add(obj.AccountID & vbTab & obj.Detail1ID & vbTab & obj.Detail2ID, obj)
            Next
        End If
        Return hash
    End Function

    ''' <summary>
    ''' Trả về danh sách AccDt1Entity theo Dt2
    ''' </summary>
    ''' <returns>ArrayList</returns>
    Public Shared Function ListAccDt1ByDt2(ByVal Detail2ID As String) As ArrayList
        Dim data As New ArrayList
        _strKey = "AccDt1Dt2.ListAcc1ByDt2"
        ' Only Detail2ID is set on a fresh entity, so the other fields keep the entity's defaults;
        ' the rows that come back are read as AccDt1Entity, not as link entities.
        _entity = New AccDt1Dt2Entity
        _entity.Detail2ID = Detail2ID
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetAction(_strKey, _entity)
        If Not (ds Is Nothing) Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New AccDt1Entity(dr)
                data.Add(obj)
            Next dr
        End If
        Return data
    End Function

    ''' <summary>
    ''' Filters on account plus detail-1 and wraps each row as a link entity; ListTableByAccDt1
    ''' below sends the same key and filter but returns the raw table.
    ''' </summary>
    Public Shared Function ListDataByAccDt1(ByVal AccountID As String, ByVal Detail1ID As String) As ArrayList
        Dim data As New ArrayList
        _strKey = "AccDt1Dt2.ListDataByAccDt1"
        _entity = New AccDt1Dt2Entity
        _entity.AccountID = AccountID
        _entity.Detail1ID = Detail1ID
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetAction(_strKey, _entity)
        If Not (ds Is Nothing) Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New AccDt1Dt2Entity(dr)
                data.Add(obj)
            Next dr
        End If
        Return data
    End Function
    ''' <summary>
    ''' Same data as ListDataByAccDt1, returned as the DataSet's first table without renaming, or as
    ''' an empty DataTable when nothing comes back.
    ''' </summary>
    Public Shared Function ListTableByAccDt1(ByVal AccountID As String, ByVal Detail1ID As String) As DataTable
        Dim tbl As New DataTable
        _strKey = "AccDt1Dt2.ListDataByAccDt1"
        _entity = New AccDt1Dt2Entity
        _entity.AccountID = AccountID
        _entity.Detail1ID = Detail1ID
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetAction(_strKey, _entity)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return tbl
    End Function
    ''' <summary>
    ''' Only AccountID is filled, so this key filters on the account alone.
    ''' </summary>
    Public Shared Function ListTableByAcc(ByVal AccountID As String) As DataTable
        Dim tbl As New DataTable
        _strKey = "AccDt1Dt2.ListDataByAcc"
        _entity = New AccDt1Dt2Entity
        _entity.AccountID = AccountID
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetAction(_strKey, _entity)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return tbl
    End Function

    ''' <summary>
    ''' Only Detail1ID is filled in the entity that is passed to the "AccDt1Dt2.ListTableByDt1"
    ''' action.
    ''' </summary>
    Public Shared Function ListTableByDt1(ByVal Detail1ID As String) As DataTable
        Dim tbl As New DataTable
        _strKey = "AccDt1Dt2.ListTableByDt1"
        _entity = New AccDt1Dt2Entity
        _entity.Detail1ID = Detail1ID
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetAction(_strKey, _entity)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return tbl
    End Function

    ''' <summary>
    ''' Looks up one link by all three key parts and passes the key string directly rather than
    ''' through _strKey.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal accID As String, ByVal Dt1ID As String, ByVal Dt2ID As String) As AccDt1Dt2Entity
        _entity = New AccDt1Dt2Entity
        _entity.AccountID = accID
        _entity.Detail1ID = Dt1ID
        _entity.Detail2ID = Dt2ID
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetAction("AccDt1Dt2.GetItemByKey", _entity)
        ' When several rows match, only the first is used; with no rows, or a Nothing DataSet, the
        ' result is Nothing, so callers must test for it.
        If Not (ds Is Nothing) AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New AccDt1Dt2Entity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The result of GetAction is discarded, so 1 comes back whenever the call returns and does not
    ''' report how many rows changed; Save, Update, Delete and the DeleteBy methods below follow the
    ''' same pattern.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As AccDt1Dt2Entity) As Integer
        _strKey = "AccDt1Dt2.AddNew"
        AccDt1Dt2DataAccess.GetAction(_strKey, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As AccDt1Dt2Entity) As Integer
        _strKey = "AccDt1Dt2.Save"
        AccDt1Dt2DataAccess.GetAction(_strKey, obj)
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As AccDt1Dt2Entity) As Integer
        _strKey = "AccDt1Dt2.Update"
        AccDt1Dt2DataAccess.GetAction(_strKey, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As AccDt1Dt2Entity) As Integer
        _strKey = "AccDt1Dt2.Delete"
        AccDt1Dt2DataAccess.GetAction(_strKey, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Sends an entity with only AccountID set, so which links are removed depends on the
    ''' "AccDt1Dt2.DeleteByAccID" action alone.
    ''' </summary>
    Public Shared Function DeleteByAccountID(ByVal AccountID As String) As Integer
        _strKey = "AccDt1Dt2.DeleteByAccID"
        _entity = New AccDt1Dt2Entity
        _entity.AccountID = AccountID
        AccDt1Dt2DataAccess.GetAction(_strKey, _entity)
        Return 1
    End Function

    Public Shared Function DeleteByDetail1ID(ByVal Detail1ID As String) As Integer
        _strKey = "AccDt1Dt2.DeleteByDt1ID"
        _entity = New AccDt1Dt2Entity
        _entity.Detail1ID = Detail1ID
        AccDt1Dt2DataAccess.GetAction(_strKey, _entity)
        Return 1
    End Function
    Public Shared Function DeleteByDetail2ID(ByVal Detail2ID As String) As Integer
        _strKey = "AccDt1Dt2.DeleteByDt2ID"
        _entity = New AccDt1Dt2Entity
        _entity.Detail2ID = Detail2ID
        AccDt1Dt2DataAccess.GetAction(_strKey, _entity)
        Return 1
    End Function

    Public Shared Function DeleteByAccID_Dt1(ByVal AccountID As String, ByVal Detail1ID As String) As Integer
        _strKey = "AccDt1Dt2.DeleteByAccID_Dt1"
        _entity = New AccDt1Dt2Entity
        _entity.AccountID = AccountID
        _entity.Detail1ID = Detail1ID
        AccDt1Dt2DataAccess.GetAction(_strKey, _entity)
        Return 1
    End Function

    ''' <summary>
    ''' Filters on detail-2 only and returns the raw first table, or an empty DataTable.
    ''' </summary>
    Public Shared Function SearchByDetail2ID(ByVal Detail2ID As String) As DataTable
        Dim tbl As New DataTable
        _strKey = "AccDt1Dt2.SearchByDetail2ID"
        _entity = New AccDt1Dt2Entity
        _entity.Detail2ID = Detail2ID
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetAction(_strKey, _entity)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return tbl
    End Function

    ''' <summary>
    ''' The search text travels in the entity's Detail2ID field, while AccountID and Detail1ID
    ''' narrow the search; the two SearchLimit methods after this one drop one of those two limits.
    ''' </summary>
    Public Shared Function SearchLimitAccDt1ByDetail2ID(ByVal AccountID As String, ByVal Detail1ID As String, ByVal strSearch As String) As DataTable
        Dim tbl As New DataTable
        _strKey = "AccDt1Dt2.SearchLimitAccDt1ByDetail2ID"
        _entity = New AccDt1Dt2Entity
        _entity.Detail1ID = Detail1ID
        _entity.AccountID = AccountID
        _entity.Detail2ID = strSearch
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetAction(_strKey, _entity)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return tbl
    End Function
    Public Shared Function SearchLimitAccByDetail2ID(ByVal AccountID As String, ByVal strSearch As String) As DataTable
        Dim tbl As New DataTable
        _strKey = "AccDt1Dt2.SearchLimitAccByDetail2ID"
        _entity = New AccDt1Dt2Entity
        _entity.AccountID = AccountID
        _entity.Detail2ID = strSearch
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetAction(_strKey, _entity)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return tbl
    End Function
    Public Shared Function SearchLimitDt1ByDetail2ID(ByVal Detail1ID As String, ByVal strSearch As String) As DataTable
        Dim tbl As New DataTable
        _strKey = "AccDt1Dt2.SearchLimitDt1ByDetail2ID"
        _entity = New AccDt1Dt2Entity
        _entity.Detail1ID = Detail1ID
        _entity.Detail2ID = strSearch
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetAction(_strKey, _entity)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return tbl
    End Function

    ''' <summary>
    ''' Name searches cannot be carried by the entity, so they go through GetActionByAr with a list
    ''' of parameter name and value pairs; the names must match the parameters that the action under
    ''' this key expects.
    ''' </summary>
    Public Shared Function SearchByDetail2Name(ByVal strSearch As String) As DataTable
        Dim tbl As New DataTable
        _strKey = "AccDt1Dt2.SearchByDetail2Name"
        Dim ar As New ArrayList
        ar.Add(New SqlParamValueEntity("@Detail2Name", strSearch))
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetActionByAr(_strKey, ar)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return tbl
    End Function

    ''' <summary>
    ''' Sends three named values: the account and detail-1 that limit the search, and the detail-2
    ''' name text.
    ''' </summary>
    Public Shared Function SearchLimitAccDt1ByDetail2Name(ByVal AccountID As String, ByVal Detail1ID As String, ByVal strSearch As String) As DataTable
        Dim tbl As New DataTable
        _strKey = "AccDt1Dt2.SearchLimitAccDt1ByDetail2Name"
        Dim ar As New ArrayList
        ar.Add(New SqlParamValueEntity("@AccountID", AccountID))
        ar.Add(New SqlParamValueEntity("@Detail1ID", Detail1ID))
        ar.Add(New SqlParamValueEntity("@Detail2Name", strSearch))
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetActionByAr(_strKey, ar)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return tbl
    End Function

    Public Shared Function SearchLimitAccByDetail2Name(ByVal AccountID As String, ByVal strSearch As String) As DataTable
        Dim tbl As New DataTable
        _strKey = "AccDt1Dt2.SearchLimitAccByDetail2Name"
        Dim ar As New ArrayList
        ar.Add(New SqlParamValueEntity("@AccountID", AccountID))
        ar.Add(New SqlParamValueEntity("@Detail2Name", strSearch))
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetActionByAr(_strKey, ar)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return tbl
    End Function
    ''' <summary>
    ''' Same as the account-limited name search above, but the search is limited by detail-1 instead
    ''' of by account.
    ''' </summary>
    Public Shared Function SearchLimitDt1ByDetail2Name(ByVal Detail1ID As String, ByVal strSearch As String) As DataTable
        Dim tbl As New DataTable
        _strKey = "AccDt1Dt2.SearchLimitDt1ByDetail2Name"
        Dim ar As New ArrayList
        ar.Add(New SqlParamValueEntity("@Detail1ID", Detail1ID))
        ar.Add(New SqlParamValueEntity("@Detail2Name", strSearch))
        Dim ds As DataSet = AccDt1Dt2DataAccess.GetActionByAr(_strKey, ar)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return tbl
    End Function
    
End Class
