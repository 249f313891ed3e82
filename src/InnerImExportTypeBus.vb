' Wraps InnerImExportTypeDataAccess, turning action names plus an optional filter entity into an
' ArrayList, a Hashtable keyed by ID, a named DataTable, a single entity or an existence check.
' Writes discard the data-access result and return 1. The action name and filter entity are
' ThreadStatic scratch fields, so each thread keeps its own.
Imports System.Data.SqlClient
Imports DataAccessTier
Imports EntityTier
Public Class InnerImExportTypeBus
    <ThreadStatic()> Private Shared _innerImExportTypeEntity As InnerImExportTypeEntity
    <ThreadStatic()> Private Shared _actionName As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim list As New ArrayList
        _actionName = "getList"
        ' Nothing as the entity means no filter; Tables(0) is indexed without checking
        ' Tables.Count.
        Dim ds As DataSet = InnerImExportTypeDataAccess.GetAction(_actionName, Nothing)
        If Not (ds Is Nothing) Then
            Dim _row As DataRow
            Dim _item As InnerImExportTypeEntity
            For Each _row In ds.Tables(0).Rows
                _item = New InnerImExportTypeEntity(_row)
                list.Add(_item)
            Next
        End If
        Return list
    End Function
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        _actionName = "getList"
        Dim ds As DataSet = InnerImExportTypeDataAccess.GetAction(_actionName, Nothing)
        If Not (ds Is Nothing) AndAlso (ds.Tables.Count > 0) Then
            dt = ds.Tables(0)
            ' The DataSet's own table is renamed, not a copy; with no result, an empty unnamed
            ' DataTable is returned instead of Nothing.
            dt.TableName = "InnerImExportType"
            Return dt
        Else : Return dt
        End If
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim list As New Hashtable
        _actionName = "getList"
        Dim ds As DataSet = InnerImExportTypeDataAccess.GetAction("getList", Nothing)
        If Not (ds Is Nothing) Then
            Dim _row As DataRow
            Dim _item As InnerImExportTypeEntity
            For Each _row In ds.Tables(0).Rows
                _item = New InnerImExportTypeEntity(_row)
                ' Keyed by the entity's ID; Add throws when an ID repeats or is Nothing, which
                ' aborts the whole load.
                list.Add(_item.ID, _item)
            Next
        End If
        Return list
    End Function
    ''' <summary>
    ''' ID has no As clause, so it is Object and is converted only when assigned to the entity's ID.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID) As InnerImExportTypeEntity
        _innerImExportTypeEntity = New InnerImExportTypeEntity
        _innerImExportTypeEntity.ID = ID
        Dim ds As DataSet = InnerImExportTypeDataAccess.GetAction("getbyPrimarykey", _innerImExportTypeEntity)
        ' Only the first returned row is used; no rows gives Nothing.
        If Not (ds Is Nothing) AndAlso (ds.Tables(0).Rows.Count > 0) Then
            Return New InnerImExportTypeEntity(ds.Tables(0).Rows(0))
        End If

        Return Nothing
    End Function
    Public Shared Function AddNew(ByVal obj As InnerImExportTypeEntity) As Integer
        _actionName = "AddNew"
        ' 1 comes back whatever the database did, so only an exception signals failure; the other
        ' writes below do the same.
        InnerImExportTypeDataAccess.GetAction(_actionName, obj)
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As InnerImExportTypeEntity) As Integer
        _actionName = "Update"
        InnerImExportTypeDataAccess.GetAction(_actionName, obj)
        Return 1 'cap nhat thanh cong
    End Function
    Public Shared Function Save(ByVal obj As InnerImExportTypeEntity) As Integer
        _actionName = "Save"
        InnerImExportTypeDataAccess.GetAction(_actionName, obj)
        Return 1 'cap nhat thanh cong
    End Function
    Public Shared Function Delete(ByVal obj As InnerImExportTypeEntity) As Integer
        _actionName = "Delete"
        InnerImExportTypeDataAccess.GetAction(_actionName, obj)
        Return 1 'cap nhat thanh cong
    End Function
    Public Shared Function isExist(ByVal ID) As Boolean

        ' ContainsKey compares by runtime type and value, so with ID typed Object a String "5"
        ' will not find a stored Integer 5. The whole list is reloaded on every call.
        If GetListHash.ContainsKey(ID) Then

            Return True
        Else
            Return False
        End If

    End Function

End Class
