' Wraps StoreDataAccess for store records. The getters shape the first returned table into
' entities, a table named StoreEntity or an ID-keyed Hashtable. The action methods forward an
' entity under a named action, and the search methods send a probe entity with only ID or only
' Name set. Reads and searches share the thread-local currentEntity and actionName fields, which
' each call overwrites before it reaches the data layer.
Option Strict On
Imports EntityTier
Imports DataAccessTier
Imports System.Data

Public Class StoreBus
    ''' <summary>
    ''' Thread-local probe for GetItemByKey and the two searches. Each of them creates a new one, so
    ''' no values carry over from one lookup to the next.
    ''' </summary>
    <ThreadStatic()> Private Shared currentEntity As StoreEntity
    ''' <summary>
    ''' The String.Empty initializer holds only on the thread that initializes the class; elsewhere
    ''' the field starts as Nothing until a call assigns it.
    ''' </summary>
    <ThreadStatic()> Private Shared actionName As String = String.Empty

#Region "Getter methods"
    Public Shared Function GetListArr() As ArrayList
        Dim result As New ArrayList
        actionName = "ArrayListALL"
        Dim ds As DataSet = StoreDataAccess.GetAction(actionName, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New StoreEntity(row)
                result.Add(obj)
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Hands back the data layer's own table after renaming it, so the caller's changes apply to
    ''' that same instance. No result gives an empty DataTable.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim result As New DataTable
        actionName = "ArrayListALL"
        Dim ds As DataSet = StoreDataAccess.GetAction(actionName, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            result = ds.Tables(0)
            result.TableName = "StoreEntity"
            Return result
        Else
            Return result
        End If
    End Function
    ''' <summary>
    ''' A repeated store ID makes Hashtable.Add throw ArgumentException, and isExist fails with it.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim result As New Hashtable
        actionName = "ArrayListALL"
        Dim ds As DataSet = StoreDataAccess.GetAction("ArrayListALL", Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New StoreEntity(row)
                result.Add(obj.ID, obj)
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Exact lookup: returns Nothing when there is no row, otherwise an entity from the first row
    ''' only.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As StoreEntity
        currentEntity = New StoreEntity
        currentEntity.ID = ID
        Dim ds As DataSet = StoreDataAccess.GetAction("GetItemByKey", currentEntity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New StoreEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function
#End Region

#Region "Action methods"
    ''' <summary>
    ''' Returns 1 whatever happens; failures show only as exceptions thrown by GetAction.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As StoreEntity) As Integer
        actionName = "AddStore"
        StoreDataAccess.GetAction(actionName, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As StoreEntity) As Integer
        actionName = "UpdateStore"
        StoreDataAccess.GetAction(actionName, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As StoreEntity) As Integer
        actionName = "SaveStore"
        StoreDataAccess.GetAction(actionName, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As StoreEntity) As Integer
        actionName = "DeleteStore"
        StoreDataAccess.GetAction(actionName, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Loads every store to test one ID, with case-sensitive key matching. A Nothing ID makes
    ''' ContainsKey throw ArgumentNullException.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        If GetListHash.ContainsKey(ID) Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region


#Region "Search entity"
    ''' <summary>
    ''' Unlike GetItemByKey, this returns every row the SearchByID action yields. The list is empty,
    ''' not Nothing, when no DataSet comes back; how closely the ID must match is decided in the
    ''' data layer.
    ''' </summary>
    Public Shared Function SearchByID(ByVal ID As String) As ArrayList
        Dim result As New ArrayList
        actionName = "SearchByID"
        currentEntity = New StoreEntity
        currentEntity.ID = ID
        Dim ds As DataSet = StoreDataAccess.GetAction(actionName, currentEntity)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New StoreEntity(row)
                result.Add(obj)
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Same shape as SearchByID, but the probe carries only Name; ID keeps whatever default a new
    ''' StoreEntity has.
    ''' </summary>
    Public Shared Function SearchByName(ByVal name As String) As ArrayList
        Dim result As New ArrayList
        actionName = "SearchByName"
        currentEntity = New StoreEntity
        currentEntity.Name = name
        Dim ds As DataSet = StoreDataAccess.GetAction(actionName, currentEntity)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New StoreEntity(row)
                result.Add(obj)
            Next
        End If
        Return result
    End Function
#End Region

End Class
