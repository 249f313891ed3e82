' Wraps SummaryStore_StoreDataAccess for records that link a summary store to a store; each record
' is identified by the pair SummaryStoreID and StoreID. The getters and the two ListBy methods
' turn the first returned table into entities or a renamed table. GetItemByKey sends a probe
' holding both IDs. The ListBy methods instead send one named SqlParamValueEntity through
' GetActionByAr. GetListHash keys on the concatenated pair, and isExist expects its argument in
' that same form.
Option Strict On
Imports EntityTier
Imports DataAccessTier
Imports System.Data

Public Class SummaryStore_StoreBus
    ''' <summary>
    ''' Thread-local probe that only GetItemByKey fills, with both halves of the key.
    ''' </summary>
    <ThreadStatic()> Private Shared currentEntity As SummaryStore_StoreEntity
    ''' <summary>
    ''' The action name of the latest call on this thread. Its String.Empty initializer applies only
    ''' on the thread that initializes the class.
    ''' </summary>
    <ThreadStatic()> Private Shared actionName As String = String.Empty

#Region "Getter methods"
    ''' <summary>
    ''' Each row becomes one link entity; an absent DataSet gives an empty list.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim result As New ArrayList
        actionName = "ArrayListALL"
        Dim ds As DataSet = SummaryStore_StoreDataAccess.GetAction(actionName, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New SummaryStore_StoreEntity(row)
                result.Add(obj)
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns the data layer's first table renamed SummaryStore_StoreEntity, or an empty DataTable
    ''' when nothing comes back.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim result As New DataTable
        actionName = "ArrayListALL"
        Dim ds As DataSet = SummaryStore_StoreDataAccess.GetAction(actionName, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            result = ds.Tables(0)
            result.TableName = "SummaryStore_StoreEntity"
            Return result
        Else
            Return result
        End If
    End Function

    ''' <summary>
    ''' The key is the two IDs joined with no separator, the form isExist takes. For example,
    ''' "S1" &amp; "23" and "S12" &amp; "3" both give "S123"; such a collision keeps the later row.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim result As New Hashtable
        actionName = "ArrayListALL"
        Dim ds As DataSet = SummaryStore_StoreDataAccess.GetAction("ArrayListALL", Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New SummaryStore_StoreEntity(row)
                ' Indexer assignment, unlike Add in the other classes, never throws on a repeated
                ' key; it simply replaces the earlier entry.
                result(obj.SummaryStoreID & obj.StoreID) = obj
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Both IDs go on the probe, so a match needs the full pair. Returns Nothing when no row comes
    ''' back.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal SummaryStoreID As String, ByVal StoreID As String) As SummaryStore_StoreEntity
        currentEntity = New SummaryStore_StoreEntity
        currentEntity.SummaryStoreID = SummaryStoreID
        currentEntity.StoreID = StoreID
        Dim ds As DataSet = SummaryStore_StoreDataAccess.GetAction("GetItemByKey", currentEntity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New SummaryStore_StoreEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function
#End Region

#Region "Action methods"
    ''' <summary>
    ''' Returns 1 whatever GetAction does; failures reach the caller only as exceptions.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As SummaryStore_StoreEntity) As Integer
        actionName = "AddSummaryStore_Store"
        SummaryStore_StoreDataAccess.GetAction(actionName, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As SummaryStore_StoreEntity) As Integer
        actionName = "UpdateSummaryStore_Store"
        SummaryStore_StoreDataAccess.GetAction(actionName, obj)
        Return 1
    End Function

    ''' <summary>
    ''' SaveSummaryStore_Store is a separate action from add and update; its behaviour is decided in
    ''' the data layer.
    ''' </summary>
    Public Shared Function Save(ByVal obj As SummaryStore_StoreEntity) As Integer
        actionName = "SaveSummaryStore_Store"
        SummaryStore_StoreDataAccess.GetAction(actionName, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As SummaryStore_StoreEntity) As Integer
        actionName = "DeleteSummaryStore_Store"
        SummaryStore_StoreDataAccess.GetAction(actionName, obj)
        Return 1
    End Function
    ''' <summary>
    ''' The caller must pass both IDs already joined. For example, SummaryStoreID "A" with StoreID
    ''' "7" is tested as "A7". A single ID matches only if it happens to equal some joined pair.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        If GetListHash.ContainsKey(ID) Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "ListBy"
    Public Shared Function ListBySummaryStoreID(ByVal SummaryStoreID As String) As ArrayList
        Dim result As New ArrayList
        actionName = "ListBySummaryStoreID"
        Dim list As New ArrayList
        list.Add(New SqlParamValueEntity("@SummaryStoreID", SummaryStoreID))
        Dim ds As DataSet = SummaryStore_StoreDataAccess.GetActionByAr(actionName, list)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New SummaryStore_StoreEntity(row)
                result.Add(obj)
            Next
        End If
        Return result
    End Function
    Public Shared Function ListByStoreID(ByVal StoreID As String) As ArrayList
        Dim result As New ArrayList
        actionName = "ListByStoreID"
        Dim list As New ArrayList
        list.Add(New SqlParamValueEntity("@StoreID", StoreID))
        Dim ds As DataSet = SummaryStore_StoreDataAccess.GetActionByAr(actionName, list)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New SummaryStore_StoreEntity(row)
                result.Add(obj)
            Next
        End If
        Return result
    End Function

#End Region

End Class
