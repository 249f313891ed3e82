' Reads and writes increased-reason records through FAIncreasedReasonDataAccess and wraps each
' returned DataRow in a FAIncreasedReasonEntity. Every method sets an SQLConst action and passes
' it with Nothing or with a probe entity holding the key or search text. The resulting DataSet
' becomes a list, a renamed table, an ID-keyed hash or a single entity. The action text and probe
' live in thread-static fields, so concurrent threads do not share them. isExist relies on
' GetListHash and therefore loads every row.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports EntityTier
Imports DataAccessTier

Public Class FAIncreasedReasonBus
    ''' <summary>
    ''' Each thread has its own probe, filled only with the field a given lookup filters on.
    ''' </summary>
    <ThreadStatic()> Private Shared probe As FAIncreasedReasonEntity
    ''' <summary>
    ''' Assigned before every read. On threads other than the initialising one it starts as Nothing,
    ''' because the initializer runs once.
    ''' </summary>
    <ThreadStatic()> Private Shared _cmdText As String = String.Empty

#Region "1. Lay tat ca danh sach"
    Public Shared Function GetListArr() As ArrayList
        Dim mylist As New ArrayList
        _cmdText = SQLConst.GET_ALL_ACTION
        Dim ds As DataSet = FAIncreasedReasonDataAccess.GetAction(_cmdText, Nothing)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim item As FAIncreasedReasonEntity
            ' Builds one entity per row of the first table; a Nothing DataSet yields an empty
            ' list.
            For Each dr In ds.Tables(0).Rows
                item = New FAIncreasedReasonEntity(dr)
                mylist.Add(item)
            Next
        End If
        Return mylist
    End Function
    Public Shared Function GetListTable() As DataTable
        Dim _table As New DataTable

        _cmdText = SQLConst.GET_ALL_ACTION
        Dim ds As DataSet = FAIncreasedReasonDataAccess.GetAction(_cmdText, Nothing)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            ' Returns the DataSet's table itself with a new name. With no DataSet or no tables, an
            ' empty table is returned.
            _table = ds.Tables(0)
            _table.TableName = "FAIncreasedReason"
            Return _table
        End If
        Return _table
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim myhash As New Hashtable

        _cmdText = SQLConst.GET_ALL_ACTION
        Dim ds As DataSet = FAIncreasedReasonDataAccess.GetAction(SQLConst.GET_ALL_ACTION, Nothing)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim item As FAIncreasedReasonEntity
            For Each dr In ds.Tables(0).Rows
                item = New FAIncreasedReasonEntity(dr)
                ' Hashtable.Add throws on a duplicate ID, so the result must hold each ID once.
                myhash.Add(item.ID, item)
            Next
        End If

        Return myhash
    End Function
    'lay theo ID
    Public Shared Function GetItemByKey(ByVal ID As String) As FAIncreasedReasonEntity
        ' The String ID is the only field set on the probe passed with GET_ITEM_ACTION.
        probe = New FAIncreasedReasonEntity
        probe.ID = ID
        Dim ds As DataSet = FAIncreasedReasonDataAccess.GetAction(SQLConst.GET_ITEM_ACTION, probe)
        If Not ds Is Nothing Then
            ' Only the first row is returned; no rows and a Nothing DataSet both give Nothing.
            If ds.Tables(0).Rows.Count > 0 Then
                Dim dr As DataRow = ds.Tables(0).Rows(0)
                Return New FAIncreasedReasonEntity(dr)
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function
#End Region

#Region "2. cac Phuong thuc them du lieu"
    Public Shared Function AddNew(ByVal obj As FAIncreasedReasonEntity) As Integer
        _cmdText = SQLConst.INS_ACTION
        ' 1 is returned unconditionally and says nothing about rows affected. Only an exception
        ' from the call reports trouble.
        FAIncreasedReasonDataAccess.GetAction(_cmdText, obj)

        Return 1
    End Function
    Public Shared Function Update(ByVal obj As FAIncreasedReasonEntity) As Integer
        _cmdText = SQLConst.UPD_ACTION
        FAIncreasedReasonDataAccess.GetAction(_cmdText, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As FAIncreasedReasonEntity) As Integer
        _cmdText = SQLConst.MERGE_ACTION
        FAIncreasedReasonDataAccess.GetAction(_cmdText, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As FAIncreasedReasonEntity) As Integer
        _cmdText = SQLConst.DEL_ACTION
        FAIncreasedReasonDataAccess.GetAction(_cmdText, obj)
        Return 1
    End Function

#End Region

#Region "4. Kiem tra su ton tai cua du lieu"
    'kiem tra theo khoa chinh

    Public Shared Function isExist(ByVal ID As String) As Boolean

        Dim mylist As Hashtable = GetListHash()
        ' Fetches all rows through GetListHash and tests Hashtable key equality between each
        ' stored ID and the argument.
        If mylist.ContainsKey(ID) Then
            Return True
        Else : Return False
        End If
    End Function
#End Region

#Region "5. Tu khoa - Thuoc tinh"
    Public Shared Function SearchByID(ByVal ID As String) As ArrayList
        Dim mylist As New ArrayList
        _cmdText = SQLConst.Search_ByID_ACTION
        probe = New FAIncreasedReasonEntity
        probe.ID = ID

        ' All rows yielded for the ID are returned, so the list may be empty or hold several
        ' entities.
        Dim ds As DataSet = FAIncreasedReasonDataAccess.GetAction(_cmdText, probe)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim item As FAIncreasedReasonEntity
            For Each dr In ds.Tables(0).Rows
                item = New FAIncreasedReasonEntity(dr)
                mylist.Add(item)
            Next
        End If
        Return mylist
    End Function
    Public Shared Function SearchByName(ByVal name As String) As ArrayList
        Dim mylist As New ArrayList
        _cmdText = SQLConst.Search_ByName_ACTION
        probe = New FAIncreasedReasonEntity
        ' Only Name is filled in on the probe sent with Search_ByName_ACTION.
        probe.Name = name

        Dim ds As DataSet = FAIncreasedReasonDataAccess.GetAction(_cmdText, probe)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim item As FAIncreasedReasonEntity
            For Each dr In ds.Tables(0).Rows
                item = New FAIncreasedReasonEntity(dr)
                mylist.Add(item)
            Next
        End If
        Return mylist
    End Function
#End Region
End Class
