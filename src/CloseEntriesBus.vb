' Business-layer access to CloseEntries records. Each Shared method names a stored procedure and
' passes it to CloseEntriesDataAccess, together with an entity or a list of named parameters. It
' then shapes the first table of the returned DataSet into an ArrayList, a Hashtable, a DataTable,
' a single entity or an Integer. Read methods build one CloseEntriesEntity per row, while write
' methods pass the caller's entity through and ignore the result. isExist is built on GetListHash,
' so every existence check reloads the whole table.
Imports DataAccessTier
Imports EntityTier
Imports System
Imports System.Collections
''' <summary>
''' Every member is Shared; each thread has its own keyItem and sql fields. Each method sets
''' sql itself before it calls the data layer.
''' </summary>
Public Class CloseEntriesBus
    ''' <summary>
    ''' Key holder for lookups. Because it is per-thread, concurrent GetItemByKey or SearchByID
    ''' calls on different threads cannot overwrite each other's key before the data layer reads it.
    ''' </summary>
    <ThreadStatic()> Private Shared keyItem As CloseEntriesEntity
    ''' <summary>
    ''' A ThreadStatic initializer runs only on the thread that runs the type initializer, so on
    ''' other threads sql is Nothing until a method assigns it.
    ''' </summary>
    <ThreadStatic()> Private Shared sql As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim lst As New ArrayList
        sql = "[CloseEntries_GetAll]"
        Dim ds As DataSet = CloseEntriesDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing Then
            ' A non-null DataSet must hold at least one table. An empty table yields an empty
            ' list, and entities keep the row order the procedure returns.
            For Each r As DataRow In ds.Tables(0).Rows
                Dim en As New CloseEntriesEntity(r)
                lst.Add(en)
            Next
        End If
        Return lst
    End Function
    Public Shared Function GetListTable() As DataTable
        Dim tbl As New DataTable
        sql = "CloseEntries_GetAll"
        Dim ds As DataSet
        ds = CloseEntriesDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            ' tbl is the DataSet's own table, so renaming it and then returning ds.Tables(0) hands
            ' back the same renamed object.
            tbl = ds.Tables(0)
            tbl.TableName = "Status"
            Return ds.Tables(0)
        Else
            Return tbl
        End If
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim hs As New Hashtable
        sql = "[CloseEntries_GetAll]"
        Dim ds As DataSet
        ds = CloseEntriesDataAccess.GetAction("[CloseEntries_GetAll]", Nothing)
        If ds IsNot Nothing Then
            For Each r As DataRow In ds.Tables(0).Rows
                Dim en As New CloseEntriesEntity(r)
                ' Hashtable.Add throws ArgumentException when two rows share an ID, so one
                ' duplicate aborts the whole load.
                hs.Add(en.ID, en)
            Next
        End If
        Return hs
    End Function
    Public Shared Function GetItemByKey(ByVal ID As Integer) As CloseEntriesEntity
        keyItem = New CloseEntriesEntity
        keyItem.ID = ID
        Dim ds As DataSet = CloseEntriesDataAccess.GetAction("[CloseEntries_GetByKey]", keyItem)
        ' Returns Nothing when there is no DataSet or no row. If several rows match, only the
        ' first becomes an entity.
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New CloseEntriesEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function
    Public Shared Function AddNew(ByVal obj As CloseEntriesEntity) As Integer
        sql = "[CloseEntries_Insert]"
        CloseEntriesDataAccess.GetAction(sql, obj)
        ' Returns 1 whenever GetAction does not throw; the value is not a count of affected rows.
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As CloseEntriesEntity) As Integer
        sql = "[CloseEntries_Update]"
        CloseEntriesDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As CloseEntriesEntity) As Integer
        sql = "[CloseEntries_Save]"
        CloseEntriesDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As CloseEntriesEntity) As Integer
        sql = "[CloseEntries_Delete]"
        CloseEntriesDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function isExist(ByVal ID As String) As Boolean
        ' Every call reloads all rows through GetListHash and then tests ID against the keys of
        ' that hash.
        Dim hs As Hashtable = GetListHash()
        If hs.ContainsKey(ID) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function SearchByID(ByVal ID As String) As ArrayList
        Dim lst As New ArrayList
        sql = "CloseEntries_Search"
        keyItem = New CloseEntriesEntity
        keyItem.ID = ID
        ' Unlike GetItemByKey, every returned row becomes an entity, so a search can yield zero,
        ' one or many results.
        Dim ds As DataSet = CloseEntriesDataAccess.GetAction(sql, keyItem)
        If ds IsNot Nothing Then
            For Each r As DataRow In ds.Tables(0).Rows
                Dim en As New CloseEntriesEntity(r)
                lst.Add(en)
            Next
        End If
        Return lst
    End Function
    Public Shared Function UpdateID(ByVal ID As Integer, ByVal newID As Integer) As Integer
        sql = "CloseEntries_UpdateID"
        Dim lst As New ArrayList
        ' The names @ID and @newID must match the parameter names of CloseEntries_UpdateID.
        lst.Add(New SqlParamValueEntity("@ID", ID))
        lst.Add(New SqlParamValueEntity("@newID", newID))
        CloseEntriesDataAccess.GetActionByAr(sql, lst)
        Return 1
    End Function
    Public Shared Function GetMaxID() As Integer
        sql = "CloseEntries_GetMaxID"
        Dim ds As DataSet
        ds = CloseEntriesDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing Then
            ' The value comes from the first column of the first row of the first table. -1 is
            ' returned only when the data layer gives back no DataSet.
            Return CInt(ds.Tables(0).Rows(0).Item(0))
        Else
            Return -1
        End If
    End Function
End Class
