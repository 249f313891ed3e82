' Reads and writes cost-adjusted reason records through FACostAdjustedReasonDataAccess and turns
' each returned DataRow into a FACostAdjustedReasonEntity. Each method chooses an SQLConst action
' and passes it with either Nothing or an entity carrying the filter or data. It then shapes the
' returned DataSet into a list, a table, a hash or a single item. The two thread-static fields
' hold the action and the probe entity for each thread, so the methods need no particular call
' order. isExist builds on GetListHash, so it loads the whole table on every check.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports EntityTier
Imports DataAccessTier

Public Class FACostAdjustedReasonBus
    ''' <summary>
    ''' ThreadStatic gives each thread its own probe, so a filter entity built by one thread's
    ''' search cannot be replaced by another thread before its data-access call.
    ''' </summary>
    <ThreadStatic()> Private Shared probe As FACostAdjustedReasonEntity
    ''' <summary>
    ''' The String.Empty initializer runs only on the thread that initialises the class, so other
    ''' threads start with Nothing. That does no harm, because each method that reads _cmdText
    ''' assigns it first.
    ''' </summary>
    <ThreadStatic()> Private Shared _cmdText As String = String.Empty

#Region "1. Lay tat ca danh sach"
    Public Shared Function GetListArr() As ArrayList
        Dim mylist As New ArrayList
        _cmdText = SQLConst.GET_ALL_ACTION
        Dim ds As DataSet = FACostAdjustedReasonDataAccess.GetAction(_cmdText, Nothing)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim item As FACostAdjustedReasonEntity
            ' Each row of the first table becomes one entity, in the order the data layer returned
            ' them. A Nothing DataSet yields an empty list instead of an error.
            For Each dr In ds.Tables(0).Rows
                item = New FACostAdjustedReasonEntity(dr)
                mylist.Add(item)
            Next
        End If
        Return mylist
    End Function
    Public Shared Function GetListTable() As DataTable
        Dim _table As New DataTable

        _cmdText = SQLConst.GET_ALL_ACTION
        Dim ds As DataSet = FACostAdjustedReasonDataAccess.GetAction(_cmdText, Nothing)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            ' The returned table is the DataSet's own table with a new name, not a copy. With no
            ' DataSet or no tables, the caller gets an empty, unnamed DataTable.
            _table = ds.Tables(0)
            _table.TableName = "FACostAdjustedReason"
            Return _table
        End If
        Return _table
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim myhash As New Hashtable

        _cmdText = SQLConst.GET_ALL_ACTION
        Dim ds As DataSet = FACostAdjustedReasonDataAccess.GetAction(SQLConst.GET_ALL_ACTION, Nothing)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim item As FACostAdjustedReasonEntity
            For Each dr In ds.Tables(0).Rows
                item = New FACostAdjustedReasonEntity(dr)
                ' Hashtable.Add throws ArgumentException if two rows share an ID, so this relies
                ' on ID being unique in the result.
                myhash.Add(item.ID, item)
            Next
        End If

        Return myhash
    End Function
    'lay theo ID
    Public Shared Function GetItemByKey(ByVal ID As Integer) As FACostAdjustedReasonEntity
        ' Only ID is filled in on the probe, which carries the key to the data layer with
        ' GET_ITEM_ACTION.
        probe = New FACostAdjustedReasonEntity
        probe.ID = ID
        Dim ds As DataSet = FACostAdjustedReasonDataAccess.GetAction(SQLConst.GET_ITEM_ACTION, probe)
        If Not ds Is Nothing Then
            ' Only the first row is used. An empty result and a Nothing DataSet both give Nothing,
            ' so callers must check for it.
            If ds.Tables(0).Rows.Count > 0 Then
                Dim dr As DataRow = ds.Tables(0).Rows(0)
                Return New FACostAdjustedReasonEntity(dr)
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function
#End Region
#Region "2. cac Phuong thuc them du lieu"
    Public Shared Function AddNew(ByVal obj As FACostAdjustedReasonEntity) As Integer
        _cmdText = SQLConst.INS_ACTION
        ' 1 is returned unconditionally, so the value carries no row count. A caller learns of a
        ' problem only if the data-access call throws.
        FACostAdjustedReasonDataAccess.GetAction(_cmdText, obj)

        Return 1
    End Function
    Public Shared Function Update(ByVal obj As FACostAdjustedReasonEntity) As Integer
        _cmdText = SQLConst.UPD_ACTION
        FACostAdjustedReasonDataAccess.GetAction(_cmdText, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As FACostAdjustedReasonEntity) As Integer
        _cmdText = SQLConst.MERGE_ACTION
        FACostAdjustedReasonDataAccess.GetAction(_cmdText, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As FACostAdjustedReasonEntity) As Integer
        _cmdText = SQLConst.DEL_ACTION
        FACostAdjustedReasonDataAccess.GetAction(_cmdText, obj)
        Return 1
    End Function

#End Region

#Region "4. Kiem tra su ton tai cua du lieu"
    'kiem tra theo khoa chinh

    Public Shared Function isExist(ByVal ID As Integer) As Boolean

        Dim mylist As Hashtable = GetListHash()
        ' Existence is decided by Hashtable key equality between each stored item.ID and the boxed
        ' Integer argument, after every row has been fetched.
        If mylist.ContainsKey(ID) Then
            Return True
        Else : Return False
        End If
    End Function
#End Region

#Region "5. Tu khoa - Thuoc tinh"
    Public Shared Function SearchByID(ByVal ID As Integer) As ArrayList
        Dim mylist As New ArrayList
        _cmdText = SQLConst.Search_ByID_ACTION
        probe = New FACostAdjustedReasonEntity
        probe.ID = ID

        ' Unlike GetItemByKey, this returns every row the search action yields, so the list may
        ' hold zero, one or several entities.
        Dim ds As DataSet = FACostAdjustedReasonDataAccess.GetAction(_cmdText, probe)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim item As FACostAdjustedReasonEntity
            For Each dr In ds.Tables(0).Rows
                item = New FACostAdjustedReasonEntity(dr)
                mylist.Add(item)
            Next
        End If
        Return mylist
    End Function
    Public Shared Function SearchByName(ByVal name As String) As ArrayList
        Dim mylist As New ArrayList
        _cmdText = SQLConst.Search_ByName_ACTION
        probe = New FACostAdjustedReasonEntity
        ' Only Name is filled in on the probe sent with Search_ByName_ACTION; ID is left at its
        ' default.
        probe.Name = name

        Dim ds As DataSet = FACostAdjustedReasonDataAccess.GetAction(_cmdText, probe)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim item As FACostAdjustedReasonEntity
            For Each dr In ds.Tables(0).Rows
                item = New FACostAdjustedReasonEntity(dr)
                mylist.Add(item)
            Next
        End If
        Return mylist
    End Function
#End Region
End Class
