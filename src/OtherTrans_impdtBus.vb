' Reads and writes OtherTrans_impdt entities, whose key is the pair ImportDetailID and
' OtherTransID. Calls that take an entity go through OtherTrans_impdtDataAccess.GetAction with a
' SQL constant. Filtered queries and bulk deletes instead pass an ArrayList of SqlParamValueEntity
' name and value pairs to GetActionByAr. Methods that return a table rename the first result table
' to ConstTable.OtherTrans_impdt and fall back to an empty table. The thread-static sql field
' takes each command before the call is made.
Imports DataAccessTier
Imports EntityTier
Imports DataAccessTier.MySQL

Public Class OtherTrans_impdtBus
    ''' <summary>
    ''' Carries both key parts into GetItemByKey; the loops declare a local with the same name,
    ''' which hides it.
    ''' </summary>
    <ThreadStatic()> Private Shared entity As OtherTrans_impdtEntity
    <ThreadStatic()> Private Shared sql As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim list As New ArrayList()
        sql = SQLConst.GET_LIST
        Dim ds As DataSet = OtherTrans_impdtDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim entity As New OtherTrans_impdtEntity(row)
                list.Add(entity)
            Next
        End If
        Return list
    End Function

    ''' <summary>
    ''' Gives the first result table renamed, or an empty unnamed table when no data set or table
    ''' comes back.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim table As New DataTable()
        sql = SQLConst.GET_LIST
        Dim ds As DataSet = OtherTrans_impdtDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = ConstTable.OtherTrans_impdt
            Return table
        End If
        Return table
    End Function
    ''-----------------------------------------------------------------------------------------------------
    ' Get list transaction from startdate to enddate
    ''-----------------------------------------------------------------------------------------------------
    Public Shared Function ListInTimePeriod(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        ' Stays empty and unnamed if the date query returns no data set or no table.
        Dim table As New DataTable()
        sql = SQLConst.GET_LIST_WITHDATE
        ' The parameter names @FromDate and @ToDate must be the ones that GET_LIST_WITHDATE binds.
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("@FromDate", fromDate))
        list.Add(New SqlParamValueEntity("@ToDate", toDate))
        Dim ds As DataSet = OtherTrans_impdtDataAccess.GetActionByAr(sql, list)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = ConstTable.OtherTrans_impdt
            Return table
        End If
        Return table
    End Function
    ''' <summary>
    ''' The key is ImportDetailID.ToUpper, a tab and OtherTransID.ToUpper, so "im7" and "ot2" give
    ''' "IM7<tab>OT2". A Nothing ID throws on ToUpper, and a repeated key makes Hashtable.Add throw.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim table As New Hashtable()
        sql = SQLConst.GET_LIST
        Dim ds As DataSet = OtherTrans_impdtDataAccess.GetAction(SQLConst.GET_LIST, Nothing)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim entity As New OtherTrans_impdtEntity(row)
                table.Add(entity.ImportDetailID.ToUpper + vbTab + entity.OtherTransID.ToUpper, entity)
            Next
        End If
        Return table
    End Function
    ''' <summary>
    ''' Sets ImportDetailID and OtherTransID on the shared entity for GET_ITEM_BYKEY; the first
    ''' returned row becomes a new entity, and Nothing means no match.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal importDetailID As String, ByVal otherTransID As String) As OtherTrans_impdtEntity
        entity = New OtherTrans_impdtEntity()
        entity.ImportDetailID = importDetailID
        entity.OtherTransID = otherTransID

        Dim ds As DataSet = OtherTrans_impdtDataAccess.GetAction(SQLConst.GET_ITEM_BYKEY, entity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New OtherTrans_impdtEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 1 whatever GetAction does, because its result is discarded; Update, Save and Delete
    ''' follow the same pattern.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As OtherTrans_impdtEntity) As Integer
        sql = SQLConst.INSERT
        OtherTrans_impdtDataAccess.GetAction(sql, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As OtherTrans_impdtEntity) As Integer
        sql = SQLConst.UPDATE
        OtherTrans_impdtDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As OtherTrans_impdtEntity) As Integer
        sql = SQLConst.SAVE

        OtherTrans_impdtDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As OtherTrans_impdtEntity) As Integer
        sql = SQLConst.DELETE
        OtherTrans_impdtDataAccess.GetAction(sql, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Uppercases both parts and joins them with a tab to match GetListHash, so ("im7", "ot2")
    ''' finds the row stored as "IM7&lt;tab&gt;OT2". The full list is reloaded on every call, and a
    ''' Nothing argument throws on ToUpper.
    ''' </summary>
    Public Shared Function isExist(ByVal importDetailID As String, ByVal otherTransID As String) As Boolean
        If GetListHash.ContainsKey(importDetailID.ToUpper + vbTab + otherTransID.ToUpper) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Filters by one OtherTransID through OtherTrans_impdt_SEL_BY_OTHERTRANSID and names the
    ''' result like GetListTable does.
    ''' </summary>
    Public Shared Function ListImportByOtherTransID(ByVal otherTransID As String) As DataTable
        Dim table As New DataTable()
        sql = SQLConst.OtherTrans_impdt_SEL_BY_OTHERTRANSID
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("@OtherTransID", otherTransID))
        Dim ds As DataSet = OtherTrans_impdtDataAccess.GetActionByAr(sql, list)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = ConstTable.OtherTrans_impdt
            Return table
        End If
        Return table
    End Function

    ''' <summary>
    ''' Runs the same detail query constant as the import/export class, but through
    ''' OtherTrans_impdtDataAccess, and names the result ConstTable.OtherTrans_impdt.
    ''' </summary>
    Public Shared Function ListDetailByOtherTransID(ByVal otherTransID As String) As DataTable
        Dim table As New DataTable()
        sql = SQLConst.OffbalanceImExp_DetailItem_SEL_BY_OTHERTRANSID
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("@OtherTransID", otherTransID))
        Dim ds As DataSet = OtherTrans_impdtDataAccess.GetActionByAr(sql, list)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = ConstTable.OtherTrans_impdt
            Return table
        End If
        Return table
    End Function

    ''' <summary>
    ''' Returns the first cell of the first row as a Double, or 0 when no data set, table or row
    ''' comes back; a DBNull cell makes CDbl throw.
    ''' </summary>
    Public Shared Function GetProgressiveAmountByImportDetailID(ByVal importDetailID As String) As Double
        sql = SQLConst.OffbBal_SEL_GetProgressiveAmountByImportDetailID
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("@IMPORTDETAILID", importDetailID))
        Dim ds As DataSet = OtherTrans_impdtDataAccess.GetActionByAr(sql, list)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return CDbl(ds.Tables(0).Rows(0).Item(0))
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Deletes through DELETE_BY_OTHERTRANSID with one parameter; it returns 1 once GetActionByAr
    ''' returns, and any exception is thrown again to the caller.
    ''' </summary>
    Public Shared Function DeleteByOtherTransID(ByVal OtherTransID As String) As Integer

        Try
            sql = SQLConst.DELETE_BY_OTHERTRANSID
            Dim lst As New ArrayList()
            lst.Add(New SqlParamValueEntity("@OtherTransID", OtherTransID))
            OtherTrans_impdtDataAccess.GetActionByAr(sql, lst)
            Return 1
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function DeleteByImportID(ByVal importID As String) As Integer

        Try
            sql = SQLConst.DELETE_BY_IMPORTID
            Dim lst As New ArrayList()
            lst.Add(New SqlParamValueEntity("@ImportID", importID))
            OtherTrans_impdtDataAccess.GetActionByAr(sql, lst)
            Return 1
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
