' Exposes fixed asset records from stored procedures as lists, hashtables, DataTables or single
' entities, and runs the add, update, save and delete procedures. The key lookup and the three
' searches each fill one field of a fresh entity and pass it to GetAction, so the entity serves as
' the parameter carrier. isExist is built on GetListHash, so it reads the whole list on every
' call. Results come from the first table of the returned DataSet.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports EntityTier
Imports DataAccessTier
Public Class FixedAssetBus
    ''' <summary>
    ''' Key or search carrier, reassigned by GetItemByKey and each Search method. It is per thread,
    ''' so calls on different threads each get their own copy.
    ''' </summary>
    <ThreadStatic()> Private Shared _objFixedAssetEntity As FixedAssetEntity
    ''' <summary>
    ''' On threads other than the first, this starts as Nothing; each method that reads it assigns
    ''' it first.
    ''' </summary>
    <ThreadStatic()> Private Shared _sql_cmd As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim lst As New ArrayList
        _sql_cmd = "pr_Ass_FixedAsset_List"
        Dim DS As DataSet = FixedAssetDataAccess.GetAction(_sql_cmd, Nothing)
        If Not DS Is Nothing Then
            For Each row As DataRow In DS.Tables(0).Rows
                Dim objFixedAssetEntity = New FixedAssetEntity(row)
                lst.Add(objFixedAssetEntity)
            Next
        End If
        Return lst
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        _sql_cmd = "pr_Ass_FixedAsset_List"
        Dim DS As DataSet = FixedAssetDataAccess.GetAction(_sql_cmd, Nothing)
        If Not DS Is Nothing AndAlso DS.Tables.Count > 0 Then
            dt = DS.Tables(0)
            dt.TableName = "FixedAsset"
            Return dt
        Else
            ' Here the empty fallback is the local dt, a fresh unnamed DataTable, so callers still
            ' never get Nothing.
            Return dt
        End If
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim lst As New Hashtable
        _sql_cmd = "pr_Ass_FixedAsset_List"
        Dim DS As DataSet = FixedAssetDataAccess.GetAction("pr_Ass_FixedAsset_List", Nothing)
        If Not DS Is Nothing Then
            For Each row As DataRow In DS.Tables(0).Rows
                Dim objFixedAssetEntity = New FixedAssetEntity(row)
                ' Keys are the string IDs. A repeated ID makes Hashtable.Add throw, and key
                ' matching is case-sensitive because the default string comparison is used.
                lst.Add(objFixedAssetEntity.ID, objFixedAssetEntity)
            Next
        End If
        Return lst
    End Function

    Public Shared Function GetItemByKey(ByVal ID As String) As FixedAssetEntity
        _objFixedAssetEntity = New FixedAssetEntity()
        ' ID is a String here, unlike the Integer key in FinancialInterpretationBus, and it is the
        ' only field set before the lookup.
        _objFixedAssetEntity.ID = ID
        Dim DS As DataSet = FixedAssetDataAccess.GetAction("pr_Ass_FixedAsset_SelectByPK", _objFixedAssetEntity)
        If Not DS Is Nothing AndAlso DS.Tables(0).Rows.Count > 0 Then
            Return New FixedAssetEntity(DS.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(ByVal obj As FixedAssetEntity) As Integer
        _sql_cmd = "pr_Ass_FixedAsset_Add"
        FixedAssetDataAccess.GetAction(_sql_cmd, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As FixedAssetEntity) As Integer
        _sql_cmd = "pr_Ass_FixedAsset_Update"
        FixedAssetDataAccess.GetAction(_sql_cmd, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As FixedAssetEntity) As Integer
        _sql_cmd = "pr_Ass_FixedAsset_Save"
        FixedAssetDataAccess.GetAction(_sql_cmd, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As FixedAssetEntity) As Integer
        _sql_cmd = "pr_Ass_FixedAsset_Delete"
        FixedAssetDataAccess.GetAction(_sql_cmd, obj)
        Return 1
    End Function

    Public Shared Function isExist(ByVal ID As String) As Boolean
        Dim found As Boolean = False
        ' Loads every asset and tests the ID in memory. For example, ID "A1" matches only if a
        ' row's ID is exactly "A1", since the comparison is case-sensitive.
        Dim ht As Hashtable = GetListHash()
        If ht.ContainsKey(ID) Then
            found = True
        End If
        Return found
    End Function

    Public Shared Function SearchByID(ByVal ID As String) As ArrayList
        Dim lst As New ArrayList
        _sql_cmd = "pr_Ass_FixedAsset_SearchByID"
        _objFixedAssetEntity = New FixedAssetEntity()
        _objFixedAssetEntity.ID = ID
        Dim DS As DataSet = FixedAssetDataAccess.GetAction(_sql_cmd, _objFixedAssetEntity)
        If Not DS Is Nothing Then
            For Each row As DataRow In DS.Tables(0).Rows
                Dim objFixedAssetEntity = New FixedAssetEntity(row)
                lst.Add(objFixedAssetEntity)
            Next
        End If
        Return lst
    End Function

    Public Shared Function SearchByName(ByVal name As String) As ArrayList
        Dim lst As New ArrayList
        _sql_cmd = "pr_Ass_FixedAsset_SearchByName"
        _objFixedAssetEntity = New FixedAssetEntity()
        ' Only Name is set, so the procedure receives an entity whose other fields are defaults.
        ' Each returned row becomes a new entity.
        _objFixedAssetEntity.Name = name
        Dim DS As DataSet = FixedAssetDataAccess.GetAction(_sql_cmd, _objFixedAssetEntity)
        If Not DS Is Nothing Then
            For Each row As DataRow In DS.Tables(0).Rows
                Dim objFixedAssetEntity = New FixedAssetEntity(row)
                lst.Add(objFixedAssetEntity)
            Next
        End If
        Return lst
    End Function

    Public Shared Function SearchByOrgCost(ByVal orgCost As Double) As ArrayList
        Dim lst As New ArrayList
        _sql_cmd = "pr_Ass_FixedAsset_SearchByOrgCost"
        _objFixedAssetEntity = New FixedAssetEntity()
        ' Same pattern as SearchByName, with OrgCost as the only field set.
        _objFixedAssetEntity.OrgCost = orgCost
        Dim DS As DataSet = FixedAssetDataAccess.GetAction(_sql_cmd, _objFixedAssetEntity)
        If Not DS Is Nothing Then
            For Each row As DataRow In DS.Tables(0).Rows
                Dim objFixedAssetEntity = New FixedAssetEntity(row)
                lst.Add(objFixedAssetEntity)
            Next
        End If
        Return lst
    End Function
#Region "Report"
    Public Shared Function GetTableFADepreciation() As DataTable
        Dim dt As New DataTable
        ' Reads the ForCommonInfo procedure and returns its first table without renaming it, or an
        ' empty table if nothing came back.
        _sql_cmd = "pr_Ass_FixedAsset_ForCommonInfo"
        Dim DS As DataSet = FixedAssetDataAccess.GetAction(_sql_cmd, Nothing)
        If Not DS Is Nothing AndAlso DS.Tables.Count > 0 Then
            Return DS.Tables(0)
        Else
            Return dt
        End If
    End Function
#End Region
End Class
