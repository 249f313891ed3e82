' Reads and writes financial-interpretation balance rows, keyed by an ID together with a year,
' through FinancialInterpretation_balanceDataAccess. Most methods send an SQLConst action with
' Nothing or a probe entity and shape the DataSet into a list, a composite-keyed hash, a table or
' one entity. ListByGroup_Year instead passes group and year as SqlParamValueEntity pairs through
' GetActionByAr. Thread-static fields keep the action and probe separate for each thread.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports EntityTier
Imports DataAccessTier
Public Class FinancialInterpretation_balanceBus
    ''' <summary>
    ''' Per-thread probe. GetItemByKey fills both ID and Year on it because the key is composite.
    ''' </summary>
    <ThreadStatic()> Private Shared probe As FinancialInterpretation_balanceEntity
    ''' <summary>
    ''' Each method that reads this assigns it first. Threads other than the initialising one start
    ''' with Nothing.
    ''' </summary>
    <ThreadStatic()> Private Shared _cmdText As String = String.Empty
#Region "1. Lay tat ca danh sach"
    Public Shared Function GetListArr() As ArrayList
        Dim mylist As New ArrayList

        _cmdText = SQLConst.GET_ALL_ACTION

        Dim ds As DataSet = FinancialInterpretation_balanceDataAccess.GetAction(_cmdText, Nothing)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim item As FinancialInterpretation_balanceEntity
            ' One entity per row of the first table; a Nothing DataSet yields an empty list.
            For Each dr In ds.Tables(0).Rows
                item = New FinancialInterpretation_balanceEntity(dr)
                mylist.Add(item)
            Next
        End If

        Return mylist
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim myhash As New Hashtable

        _cmdText = SQLConst.GET_ALL_ACTION

        Dim ds As DataSet = FinancialInterpretation_balanceDataAccess.GetAction(SQLConst.GET_ALL_ACTION, Nothing)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim item As FinancialInterpretation_balanceEntity
            For Each dr In ds.Tables(0).Rows
                ' Callers looking up this hash must build the same ID, tab, year string, since
                ' neither part alone is a key.
                item = New FinancialInterpretation_balanceEntity(dr)
                ' The hash is keyed by ID and year, a tab between them: one ID has a row each year.
                myhash.Add(item.ID & vbTab & item.Year, item)
            Next
        End If
        Return myhash
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim _table As New DataTable

        _cmdText = SQLConst.GET_ALL_ACTION

        Dim ds As DataSet = FinancialInterpretation_balanceDataAccess.GetAction(_cmdText, Nothing)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            ' Returns the DataSet's own table with a new name. The fallback is a fresh, unnamed
            ' DataTable.
            _table = ds.Tables(0)
            _table.TableName = "FinancialInterpretation_balance"
            Return _table
        End If
        Return New DataTable
    End Function
    'lay 1 theo key
    Public Shared Function GetItemByKey(ByVal ID As Integer, ByVal year As Integer) As FinancialInterpretation_balanceEntity
        probe = New FinancialInterpretation_balanceEntity
        ' Both parts of the key are set, so the probe picks out one year's row for the ID.
        probe.ID = ID
        probe.[Year] = [year]
        Dim ds As DataSet = FinancialInterpretation_balanceDataAccess.GetAction(SQLConst.GET_ITEM_ACTION, probe)
        If Not ds Is Nothing Then
            ' Only the first row is used; no rows and no DataSet both give Nothing.
            If ds.Tables(0).Rows.Count > 0 Then
                Dim dr As DataRow = ds.Tables(0).Rows(0)
                Return New FinancialInterpretation_balanceEntity(dr)
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function
    Public Shared Function AddNew(ByVal obj As FinancialInterpretation_balanceEntity) As Integer
        _cmdText = SQLConst.INS_ACTION
        ' 1 is returned unconditionally, with no row count. Only an exception from the call
        ' signals failure.
        FinancialInterpretation_balanceDataAccess.GetAction(_cmdText, obj)

        Return 1
    End Function
    Public Shared Function Update(ByVal obj As FinancialInterpretation_balanceEntity) As Integer
        _cmdText = SQLConst.UPD_ACTION
        FinancialInterpretation_balanceDataAccess.GetAction(_cmdText, obj)
        Return 1
    End Function
    'hop nhat du lieu. neu khoa chinh ton tai, cap nhat, neu khong ton tai thi them moi
    Public Shared Function Save(ByVal obj As FinancialInterpretation_balanceEntity) As Integer

        _cmdText = SQLConst.MERGE_ACTION
        FinancialInterpretation_balanceDataAccess.GetAction(_cmdText, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As FinancialInterpretation_balanceEntity) As Integer

        _cmdText = SQLConst.DEL_ACTION
        FinancialInterpretation_balanceDataAccess.GetAction(_cmdText, obj)
        Return 1
    End Function
    Public Shared Function ListData() As DataTable
        _cmdText = SQLConst.GET_ALL_ACTION
        Dim ds As DataSet
        ds = FinancialInterpretation_balanceDataAccess.GetAction(_cmdText, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            ' Same query as GetListTable, but the table is returned without being renamed.
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
    Public Shared Function ListByGroup_Year(ByVal group As Integer, ByVal year As Integer) As DataTable
        _cmdText = SQLConst.GET_BY_GROUP_YEAR

        Dim _list As ArrayList = New ArrayList
        ' Group and year go to GetActionByAr as separate named parameters instead of on a probe
        ' entity.
        _list.Add(New SqlParamValueEntity(SQLParam.GROUPID, group))
        _list.Add(New SqlParamValueEntity(SQLParam.year, year))

        Dim ds As DataSet = FinancialInterpretation_balanceDataAccess.GetActionByAr(_cmdText, _list)

        ' The first result table is returned as is, or an empty table when nothing came back.
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
#End Region

End Class
