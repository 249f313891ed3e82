' Loads and stores named configuration entries through ConfigDataAccess. Each Shared method sets a
' stored-procedure name and passes an entity or Nothing. Entries are identified by Name:
' GetListHash keys them by upper-cased name, and GetItemByKey puts its argument into Name on the
' per-thread key entity.
Imports EntityTier
Imports DataAccessTier
Imports System
Imports System.Collections
Public Class ConfigBus
    ''' <summary>
    ''' Per-thread, so another thread's call cannot replace a lookup's key between its assignment
    ''' and GetAction.
    ''' </summary>
    <ThreadStatic()> Private Shared keyItem As ConfigEntity
    <ThreadStatic()> Private Shared sql As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim lst As New ArrayList
        sql = "[Config_GetAll]"
        Dim ds As DataSet = ConfigDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing Then
            ' No DataSet gives an empty list; each row of the first table becomes one entity.
            For Each r As DataRow In ds.Tables(0).Rows
                Dim en As New ConfigEntity(r)
                lst.Add(en)
            Next
        End If
        Return lst
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim hs As New Hashtable
        sql = "[Config_GetAll]"
        Dim ds As DataSet
        ds = ConfigDataAccess.GetAction("[Config_GetAll]", Nothing)
        If ds IsNot Nothing Then
            For Each r As DataRow In ds.Tables(0).Rows
                Dim en As New ConfigEntity(r)
                ' Upper-casing lets callers look names up regardless of case, so "Rate" and "RATE"
                ' both map to "RATE". Two names that differ only in case make Hashtable.Add throw
                ' ArgumentException.
                hs.Add(en.Name.ToUpper, en)
            Next
        End If
        Return hs
    End Function
    Public Shared Function GetListTable() As DataTable
        Dim tbl As New DataTable
        sql = "[Config_GetAll]"
        Dim ds As DataSet
        ds = ConfigDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            tbl = ds.Tables(0)
            tbl.TableName = "Quy định"
            Return tbl
        End If
        Return New DataTable
    End Function
    Public Shared Function GetItemByKey(ByVal ID As String) As ConfigEntity
        keyItem = New ConfigEntity
        ' The ID argument goes into Name, the field GetListHash keys on. Here it keeps the
        ' caller's casing rather than being upper-cased.
        keyItem.Name = ID
        Dim ds As DataSet = ConfigDataAccess.GetAction("[Config_GetByKey]", keyItem)
        ' Returns Nothing when there is no DataSet or no row, and only the first row is used.
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New ConfigEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(ByVal obj As ConfigEntity) As Integer
        sql = "[Config_Insert]"
        ConfigDataAccess.GetAction(sql, obj)
        ' Returns 1 whenever GetAction does not throw.
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As ConfigEntity) As Integer
        sql = "[Config_Update]"
        ConfigDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As ConfigEntity) As Integer
        sql = "[Config_Delete]"
        ConfigDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As ConfigEntity) As Integer
        sql = "[Config_Save]"
        ConfigDataAccess.GetAction(sql, obj)
        Return 1
    End Function
End Class
