' Wraps SummaryStoreDataAccess for summary store records. The getters turn the first table of the
' returned DataSet into entities, a table renamed SummaryStoreEntity or a Hashtable keyed by ID.
' The action methods forward an entity under a named action. The two searches send a new probe
' entity with only ID or only Name set. State between steps lives only in the thread-local probe
' and action name, which each call writes before calling the data layer.
Option Strict On
Imports EntityTier
Imports DataAccessTier
Imports System.Data

Public Class SummaryStoreBus
    ''' <summary>
    ''' Probe entity that GetItemByKey, SearchByID and SearchByName each create anew. ThreadStatic
    ''' keeps one per thread.
    ''' </summary>
    <ThreadStatic()> Private Shared currentEntity As SummaryStoreEntity
    ''' <summary>
    ''' Holds the action name of the latest call on this thread. Its String.Empty initializer takes
    ''' effect only on the thread that initializes the class.
    ''' </summary>
    <ThreadStatic()> Private Shared actionName As String = String.Empty

#Region "Getter methods"
    ''' <summary>
    ''' Returns an empty ArrayList, not Nothing, when the data layer returns no DataSet.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim result As New ArrayList
        actionName = "ArrayListALL"
        Dim ds As DataSet = SummaryStoreDataAccess.GetAction(actionName, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New SummaryStoreEntity(row)
                result.Add(obj)
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' The returned table is the data layer's first table under a new name. An absent DataSet or
    ''' table yields an empty DataTable with no columns.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim result As New DataTable
        actionName = "ArrayListALL"
        Dim ds As DataSet = SummaryStoreDataAccess.GetAction(actionName, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            result = ds.Tables(0)
            result.TableName = "SummaryStoreEntity"
            Return result
        Else
            Return result
        End If
    End Function
    ''' <summary>
    ''' Hashtable.Add throws ArgumentException if two rows share an ID, so isExist depends on IDs
    ''' being unique.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim result As New Hashtable
        actionName = "ArrayListALL"
        Dim ds As DataSet = SummaryStoreDataAccess.GetAction("ArrayListALL", Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New SummaryStoreEntity(row)
                result.Add(obj.ID, obj)
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Looks up by ID alone under the literal GetItemByKey action. Returns Nothing for no rows, or
    ''' an entity from the first row.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As SummaryStoreEntity
        currentEntity = New SummaryStoreEntity
        currentEntity.ID = ID
        Dim ds As DataSet = SummaryStoreDataAccess.GetAction("GetItemByKey", currentEntity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New SummaryStoreEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function
#End Region

#Region "Action methods"
    ''' <summary>
    ''' Returns 1 regardless of the data layer's result; only an exception reports failure.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As SummaryStoreEntity) As Integer
        actionName = "AddSummaryStore"
        SummaryStoreDataAccess.GetAction(actionName, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As SummaryStoreEntity) As Integer
        actionName = "UpdateSummaryStore"
        SummaryStoreDataAccess.GetAction(actionName, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Save has its own SaveSummaryStore action; what sets it apart from AddNew and Update is
    ''' decided in the data layer.
    ''' </summary>
    Public Shared Function Save(ByVal obj As SummaryStoreEntity) As Integer
        actionName = "SaveSummaryStore"
        SummaryStoreDataAccess.GetAction(actionName, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As SummaryStoreEntity) As Integer
        actionName = "DeleteSummaryStore"
        SummaryStoreDataAccess.GetAction(actionName, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Reloads every summary store per call and matches the ID case-sensitively. A Nothing ID
    ''' throws ArgumentNullException from ContainsKey.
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
    ''' Returns every row the SearchByID action yields, which can be more than the single row
    ''' GetItemByKey gives. The list is empty when no DataSet returns.
    ''' </summary>
    Public Shared Function SearchByID(ByVal ID As String) As ArrayList
        Dim result As New ArrayList
        actionName = "SearchByID"
        currentEntity = New SummaryStoreEntity
        currentEntity.ID = ID
        Dim ds As DataSet = SummaryStoreDataAccess.GetAction(actionName, currentEntity)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New SummaryStoreEntity(row)
                result.Add(obj)
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' The probe carries only Name, so the data layer sees the entity's default ID.
    ''' </summary>
    Public Shared Function SearchByName(ByVal name As String) As ArrayList
        Dim result As New ArrayList
        actionName = "SearchByName"
        currentEntity = New SummaryStoreEntity
        currentEntity.Name = name
        Dim ds As DataSet = SummaryStoreDataAccess.GetAction(actionName, currentEntity)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New SummaryStoreEntity(row)
                result.Add(obj)
            Next
        End If
        Return result
    End Function
#End Region

End Class
