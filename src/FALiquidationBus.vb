' Reads and writes liquidation records through FALiquidationDataAccess, both by their own ID and
' by the FAID they refer to. Each method picks an SQLConst action and sends it with Nothing or a
' probe FALiquidationEntity. It then turns the DataSet into a list, a table, an ID-keyed hash, a
' single entity or a yes/no answer. The per-thread fields carry the action and probe for the
' current call only. isExist goes through GetListHash and so reads every row, while isExistFAID
' and isExistNumber ask the data layer directly.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports EntityTier
Imports DataAccessTier

Public Class FALiquidationBus
    ''' <summary>
    ''' Per-thread probe. Each lookup sets only ID, FAID or Number on it before the data-access
    ''' call.
    ''' </summary>
    <ThreadStatic()> Private Shared probe As FALiquidationEntity
    ''' <summary>
    ''' The initializer applies only to the thread that initialises the class, but every method that
    ''' reads this field assigns it first.
    ''' </summary>
    <ThreadStatic()> Private Shared _cmdText As String = String.Empty

#Region "1. Lay tat ca danh sach"
    Public Shared Function GetListArr() As ArrayList
        Dim mylist As New ArrayList
        _cmdText = SQLConst.GET_ALL_ACTION
        Dim ds As DataSet = FALiquidationDataAccess.GetAction(_cmdText, Nothing)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim item As FALiquidationEntity
            ' One entity per row of the first table; a Nothing DataSet gives an empty list.
            For Each dr In ds.Tables(0).Rows
                item = New FALiquidationEntity(dr)
                mylist.Add(item)
            Next
        End If
        Return mylist
    End Function
    Public Shared Function GetListTable() As DataTable
        Dim _table As New DataTable

        _cmdText = SQLConst.GET_ALL_ACTION
        Dim ds As DataSet = FALiquidationDataAccess.GetAction(_cmdText, Nothing)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            ' The DataSet's own table is renamed and returned; otherwise the caller gets an empty,
            ' unnamed table.
            _table = ds.Tables(0)
            _table.TableName = "FALiquidation"
            Return _table
        End If
        Return _table
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim myhash As New Hashtable

        _cmdText = SQLConst.GET_ALL_ACTION
        Dim ds As DataSet = FALiquidationDataAccess.GetAction(SQLConst.GET_ALL_ACTION, Nothing)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim item As FALiquidationEntity
            For Each dr In ds.Tables(0).Rows
                item = New FALiquidationEntity(dr)
                ' A duplicate ID makes Hashtable.Add throw, so IDs must be unique in the result.
                myhash.Add(item.ID, item)
            Next
        End If

        Return myhash
    End Function
    'lay theo ID
    Public Shared Function GetItemByKey(ByVal ID As String) As FALiquidationEntity
        ' Only ID is filled in on the probe used with GET_ITEM_ACTION.
        probe = New FALiquidationEntity
        probe.ID = ID
        Dim ds As DataSet = FALiquidationDataAccess.GetAction(SQLConst.GET_ITEM_ACTION, probe)
        If Not ds Is Nothing Then
            ' First row only; an empty result or a Nothing DataSet gives Nothing.
            If ds.Tables(0).Rows.Count > 0 Then
                Dim dr As DataRow = ds.Tables(0).Rows(0)
                Return New FALiquidationEntity(dr)
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function
#End Region

#Region "3. Lay theo cac dieu kien"
    Public Shared Function GetItemByFAID(ByVal FAID As String) As FALiquidationEntity
        probe = New FALiquidationEntity
        ' The lookup is by FAID, not by this record's own ID, and only the first matching row is
        ' returned. If several rows share the FAID, the rest are dropped.
        probe.FAID = FAID
        Dim ds As DataSet = FALiquidationDataAccess.GetAction(SQLConst.GET_ITEMByFAID_ACTION, probe)
        If Not ds Is Nothing Then
            ' An empty result and a Nothing DataSet both give Nothing.
            If ds.Tables(0).Rows.Count > 0 Then
                Dim dr As DataRow = ds.Tables(0).Rows(0)
                Return New FALiquidationEntity(dr)
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function
#End Region

#Region "2. cac Phuong thuc them du lieu"
    Public Shared Function AddNew(ByVal obj As FALiquidationEntity) As Integer
        _cmdText = SQLConst.INS_ACTION
        ' 1 is returned unconditionally, so the value carries no row count. Failure reaches the
        ' caller only as an exception from the call.
        FALiquidationDataAccess.GetAction(_cmdText, obj)

        Return 1
    End Function
    Public Shared Function Update(ByVal obj As FALiquidationEntity) As Integer
        _cmdText = SQLConst.UPD_ACTION
        FALiquidationDataAccess.GetAction(_cmdText, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As FALiquidationEntity) As Integer
        _cmdText = SQLConst.MERGE_ACTION
        FALiquidationDataAccess.GetAction(_cmdText, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As FALiquidationEntity) As Integer
        _cmdText = SQLConst.DEL_ACTION
        FALiquidationDataAccess.GetAction(_cmdText, obj)
        Return 1
    End Function

#End Region

#Region "4. Kiem tra su ton tai cua du lieu"
    'kiem tra theo khoa chinh

    Public Shared Function isExist(ByVal ID As String) As Boolean

        Dim mylist As Hashtable = GetListHash()
        ' All rows are loaded through GetListHash before the key is checked by Hashtable equality.
        If mylist.ContainsKey(ID) Then
            Return True
        Else : Return False
        End If
    End Function
    'Hop dong thanh ly ton tai theo FAID
    Public Shared Function isExistFAID(ByVal FAID As String) As Boolean
        _cmdText = SQLConst.isExistFAID
        Dim _result As Boolean = False
        probe = New FALiquidationEntity
        probe.FAID = FAID

        ' Unlike isExist, this asks the data layer with isExistFAID rather than loading the whole
        ' list.
        Dim ds As DataSet = FALiquidationDataAccess.GetAction(_cmdText, probe)
        ' Any returned row means a liquidation exists for the FAID. Otherwise _result stays False,
        ' including when the DataSet is Nothing.
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return True
        End If
        Return _result
    End Function
    Public Shared Function isExistNumber(ByVal Number As String) As Boolean
        _cmdText = SQLConst.isExistNumberFA
        Dim _result As Boolean = False
        probe = New FALiquidationEntity
        ' Only Number is filled in on the probe for isExistNumberFA.
        probe.Number = Number

        Dim ds As DataSet = FALiquidationDataAccess.GetAction(_cmdText, probe)
        ' True on any returned row; False for an empty result or a Nothing DataSet.
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return True
        End If
        Return _result
    End Function
#End Region

#Region "5. Tu khoa - Thuoc tinh"
    Public Shared Function SearchByID(ByVal ID As String) As ArrayList
        Dim mylist As New ArrayList
        _cmdText = SQLConst.Search_ByID_ACTION
        probe = New FALiquidationEntity
        probe.ID = ID

        ' Every row yielded for the ID is returned, so the list may be empty.
        Dim ds As DataSet = FALiquidationDataAccess.GetAction(_cmdText, probe)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim item As FALiquidationEntity
            For Each dr In ds.Tables(0).Rows
                item = New FALiquidationEntity(dr)
                mylist.Add(item)
            Next
        End If
        Return mylist
    End Function

#End Region
#Region "Report"
    Public Shared Function GetListFALiquidated() As DataTable

        _cmdText = SQLConst.Get_ALL_FALiquidated
        Dim _table As New DataTable
        Dim ds As DataSet = FALiquidationDataAccess.GetAction(_cmdText, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then

            ' The first result table is returned unrenamed, or an empty table if nothing came
            ' back.
            Return ds.Tables(0)
        End If
        Return _table
    End Function
#End Region
End Class
