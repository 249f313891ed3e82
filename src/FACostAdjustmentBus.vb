' Reads and writes cost-adjustment records through FACostAdjustmentDataAccess and also answers
' report and amount queries. Most methods pick an SQLConst action and send it with Nothing or a
' probe FACostAdjustmentEntity. They then shape the returned DataSet into a list, table, hash,
' entity or flag. GetAmountIncrease and GetAmountDecrease instead send a list of
' SqlParamValueEntity name/value pairs through GetActionByAr and read back a single number.
' Thread-static fields keep the action text and probe separate for each thread, and isExist reuses
' GetListHash, so it reads every row.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports EntityTier
Imports DataAccessTier

Public Class FACostAdjustmentBus
    ''' <summary>
    ''' Per-thread probe entity. Each lookup fills only the field it filters on before handing the
    ''' probe to the data layer.
    ''' </summary>
    <ThreadStatic()> Private Shared probe As FACostAdjustmentEntity
    ''' <summary>
    ''' Each method sets this before reading it. Threads other than the one that initialised the
    ''' class start with Nothing, not String.Empty.
    ''' </summary>
    <ThreadStatic()> Private Shared _cmdText As String = String.Empty

#Region "1. Lay tat ca danh sach"
    Public Shared Function GetListArr() As ArrayList
        Dim mylist As New ArrayList
        _cmdText = SQLConst.GET_ALL_ACTION
        Dim ds As DataSet = FACostAdjustmentDataAccess.GetAction(_cmdText, Nothing)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim item As FACostAdjustmentEntity
            ' One entity is made per row of the first table; a Nothing DataSet gives an empty
            ' list.
            For Each dr In ds.Tables(0).Rows
                item = New FACostAdjustmentEntity(dr)
                mylist.Add(item)
            Next
        End If
        Return mylist
    End Function
    Public Shared Function GetListTable() As DataTable
        Dim _table As New DataTable

        _cmdText = SQLConst.GET_ALL_ACTION
        Dim ds As DataSet = FACostAdjustmentDataAccess.GetAction(_cmdText, Nothing)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            ' Hands back the DataSet's own table with a new name, or an empty, unnamed table when
            ' nothing came back.
            _table = ds.Tables(0)
            _table.TableName = "FACostAdjustment"
            Return _table
        End If
        Return _table
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim myhash As New Hashtable

        _cmdText = SQLConst.GET_ALL_ACTION
        Dim ds As DataSet = FACostAdjustmentDataAccess.GetAction(SQLConst.GET_ALL_ACTION, Nothing)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim item As FACostAdjustmentEntity
            For Each dr In ds.Tables(0).Rows
                item = New FACostAdjustmentEntity(dr)
                ' A repeated ID makes Hashtable.Add throw, so IDs must be unique in the result.
                myhash.Add(item.ID, item)
            Next
        End If

        Return myhash
    End Function
    'lay theo ID
    Public Shared Function GetItemByKey(ByVal ID As String) As FACostAdjustmentEntity
        ' The key here is a String ID, and only that field is set on the probe.
        probe = New FACostAdjustmentEntity
        probe.ID = ID
        Dim ds As DataSet = FACostAdjustmentDataAccess.GetAction(SQLConst.GET_ITEM_ACTION, probe)
        If Not ds Is Nothing Then
            ' Only the first row is used. No rows and no DataSet both give Nothing.
            If ds.Tables(0).Rows.Count > 0 Then
                Dim dr As DataRow = ds.Tables(0).Rows(0)
                Return New FACostAdjustmentEntity(dr)
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function
#End Region
#Region "3. Lay theo dieu kien Thu goc tang"
    Public Shared Function GetListFACostAdjusted() As DataTable

        _cmdText = SQLConst.Get_ALL_FACOSTADJUSTED
        Dim _table As New DataTable
        Dim ds As DataSet = FACostAdjustmentDataAccess.GetAction(_cmdText, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then

            ' Returns the first result table as is, without renaming it, or an empty table when
            ' the DataSet is Nothing or holds no tables.
            Return ds.Tables(0)
        End If
        Return _table

    End Function
    Public Shared Function GetAmountIncrease(ByVal FAID As String, ByVal [date] As DateTime) As Double

        _cmdText = SQLConst.GET_AMOUNTINCREASERD
        Dim _list As ArrayList = New ArrayList
        ' The filters travel as name/value pairs in a list rather than on an entity, so
        ' GetActionByAr receives the FAID and the adjustment date as two separate SQL parameters.
        _list.Add(New SqlParamValueEntity(SQLParam.FAID, FAID))
        _list.Add(New SqlParamValueEntity(SQLParam.DateADJUSTMENT, [date]))
        Dim ds As DataSet = FACostAdjustmentDataAccess.GetActionByAr(_cmdText, _list)

        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            ' The amount is the first column of the first row, converted with CDbl, so the query
            ' must return a numeric value there. 0 is returned only when the DataSet is Nothing or
            ' has no rows.
            Return CDbl(ds.Tables(0).Rows(0)(0))
        End If
        Return 0
    End Function
    Public Shared Function GetAmountDecrease(ByVal FAID As String, ByVal [date] As DateTime) As Double
        _cmdText = SQLConst.GET_AMOUNTDECREASERD

        Dim _list As ArrayList = New ArrayList
        ' Mirrors GetAmountIncrease but uses GET_AMOUNTDECREASERD. Both take the same FAID and
        ' date parameters, so the two results refer to the same record and date.
        _list.Add(New SqlParamValueEntity(SQLParam.FAID, FAID))
        _list.Add(New SqlParamValueEntity(SQLParam.DateADJUSTMENT, [date]))
        Dim ds As DataSet = FACostAdjustmentDataAccess.GetActionByAr(_cmdText, _list)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then

            Return CDbl(ds.Tables(0).Rows(0)(0))
        End If
        Return 0
    End Function
#End Region

#Region "2. cac Phuong thuc them du lieu"
    Public Shared Function AddNew(ByVal obj As FACostAdjustmentEntity) As Integer
        _cmdText = SQLConst.INS_ACTION
        ' 1 is returned unconditionally, so the value carries no row count. Only an exception from
        ' the call tells the caller something went wrong.
        FACostAdjustmentDataAccess.GetAction(_cmdText, obj)

        Return 1
    End Function
    Public Shared Function Update(ByVal obj As FACostAdjustmentEntity) As Integer
        _cmdText = SQLConst.UPD_ACTION
        FACostAdjustmentDataAccess.GetAction(_cmdText, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As FACostAdjustmentEntity) As Integer
        _cmdText = SQLConst.MERGE_ACTION
        FACostAdjustmentDataAccess.GetAction(_cmdText, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As FACostAdjustmentEntity) As Integer
        _cmdText = SQLConst.DEL_ACTION
        FACostAdjustmentDataAccess.GetAction(_cmdText, obj)
        Return 1
    End Function

#End Region

#Region "4. Kiem tra su ton tai cua du lieu"
    'kiem tra theo khoa chinh

    Public Shared Function isExist(ByVal ID As String) As Boolean

        Dim mylist As Hashtable = GetListHash()
        ' GetListHash fetches every row, then the Hashtable key equality between each stored ID
        ' and the String argument decides the result.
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
        probe = New FACostAdjustmentEntity
        probe.ID = ID

        ' Returns all rows the search action yields for this ID, possibly none.
        Dim ds As DataSet = FACostAdjustmentDataAccess.GetAction(_cmdText, probe)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim item As FACostAdjustmentEntity
            For Each dr In ds.Tables(0).Rows
                item = New FACostAdjustmentEntity(dr)
                mylist.Add(item)
            Next
        End If
        Return mylist
    End Function
    Public Shared Function isExistNumber(ByVal Number As String) As Boolean
        _cmdText = SQLConst.isExistNumberFA
        Dim _result As Boolean = False
        probe = New FACostAdjustmentEntity
        ' Only Number is filled in on the probe sent with isExistNumberFA.
        probe.Number = Number

        Dim ds As DataSet = FACostAdjustmentDataAccess.GetAction(_cmdText, probe)
        ' Any returned row means the number is already in use. _result stays False otherwise,
        ' including when the DataSet is Nothing.
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return True
        End If
        Return _result
    End Function
#End Region
End Class
