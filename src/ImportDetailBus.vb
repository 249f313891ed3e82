' Business layer over ImportDetailDataAccess for import detail rows. Methods pick a procedure and
' pass either an ImportDetailEntity to GetAction or a list of SqlParamValueEntity pairs to
' GetActionByAr. The returned DataSet is then shaped into lists, a hash keyed by ID, tables, one
' entity, sums or a fixed 1 from writes. Beyond the ID-based reads and writes, it also fetches the
' apportion detail tables for an import and four account-filtered sums. isExist relies on
' GetListHash; the other methods are independent.
Imports DataAccessTier
Imports EntityTier
''' <summary>
''' All members are Shared. objImportDetail and spName are one per thread and
''' overwritten on each call.
''' </summary>
Public Class ImportDetailBus
    ''' <summary>
    ''' Scratch entity that ListByImportID and GetItemByKey fill with a key and hand to GetAction;
    ''' ThreadStatic keeps each thread's key to itself.
    ''' </summary>
    <ThreadStatic()> Private Shared objImportDetail As ImportDetailEntity
    <ThreadStatic()> Private Shared spName As String = String.Empty
    ''' <summary>
    ''' Wraps each row of the first result table in an ImportDetailEntity, in row order. A Nothing
    ''' data set yields an empty list, and a non-null data set must contain at least one table.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim result As New ArrayList
        spName = "spt_ImportDetail_SelImportDetail"
        Dim ds As DataSet = ImportDetailDataAccess.GetAction(spName, Nothing)
        If Not (ds Is Nothing) Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New ImportDetailEntity(dr)
                result.Add(obj)
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' The table is renamed spt_ImportDetail_OrderByImportID, which is not the procedure it came
    ''' from, so code looking it up by name must use that string. With no result, a new empty table
    ''' is returned instead of Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        spName = "spt_ImportDetail_SelImportDetail"
        Dim ds As DataSet = ImportDetailDataAccess.GetAction(spName, Nothing)
        If (Not (ds Is Nothing)) AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = "spt_ImportDetail_OrderByImportID"
            Return dt
        End If
        Return dt
    End Function

    Public Shared Function ListInTimePeriod(ByVal fromDate As DateTime, ByVal toDate As DateTime) As DataTable
        Dim dt As New DataTable
        spName = "spt_ImportDetail_Date"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@fromdate", fromDate))
        arr.Add(New SqlParamValueEntity("@todate", toDate))
        Dim ds As DataSet = ImportDetailDataAccess.GetActionByAr(spName, arr)
        If (Not (ds Is Nothing)) AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = "spt_ImportDetail_OrderByImportID"
            Return dt
        End If
        Return dt
    End Function


    ''' <summary>
    ''' Builds an ID-keyed map of entities. Hashtable.Add throws on a repeated or Nothing ID, so one
    ''' bad row aborts the whole call.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim result As New Hashtable
        spName = "spt_ImportDetail_SelImportDetail"
        Dim ds As DataSet = ImportDetailDataAccess.GetAction("spt_ImportDetail_SelImportDetail", Nothing)
        If Not (ds Is Nothing) Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New ImportDetailEntity(dr)
                result.Add(obj.ID, obj)
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns Nothing, not an empty table, when there is no data set or table; callers must check
    ''' before use.
    ''' </summary>
    Public Shared Function ListByImportID(ByVal ImportID As String) As DataTable
        spName = "spt_ImportDetail_SelectByImportID"
        objImportDetail = New ImportDetailEntity

        objImportDetail.ImportID = ImportID
        Dim ds As DataSet = ImportDetailDataAccess.GetAction(spName, objImportDetail)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the entity from the first row only, so extra rows for the same ID are ignored. It
    ''' returns Nothing when the data set is Nothing or its first table is empty.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As ImportDetailEntity
        objImportDetail = New ImportDetailEntity
        objImportDetail.ID = ID
        Dim ds As DataSet = ImportDetailDataAccess.GetAction("spt_ImportDetail_SelItem", objImportDetail)
        If Not (ds Is Nothing) AndAlso ds.Tables(0).Rows.Count > 0 Then
            Dim obj As New ImportDetailEntity(ds.Tables(0).Rows(0))
            Return obj
        End If
        Return Nothing
    End Function

    Public Shared Function GetApportionDetailByImportID(ByVal importID As String) As DataTable
        spName = "spt_ImportDetail_GetApportionDetailByImportID"
        Dim ar As New ArrayList
        ar.Add(New SqlParamValueEntity("@ImportID", importID))
        Dim ds As DataSet = ImportDetailDataAccess.GetActionByAr(spName, ar)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Same shape as GetApportionDetailByImportID, but runs the tax apportion procedure. An empty
    ''' DataTable with no columns stands in for a missing result.
    ''' </summary>
    Public Shared Function GetAppImportTaxDetailByImportID(ByVal importID As String) As DataTable
        spName = "spt_ImportDetail_GetApportionTaxDetailByImportID"
        Dim ar As New ArrayList
        ar.Add(New SqlParamValueEntity("@ImportID", importID))
        Dim ds As DataSet = ImportDetailDataAccess.GetActionByAr(spName, ar)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
    ''' <summary>
    ''' Ignores the data set GetAction returns and yields 1 whenever no exception escapes, so the
    ''' value cannot signal how many rows were written.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As ImportDetailEntity) As Integer
        spName = "spt_ImportDetail_Add"
        ImportDetailDataAccess.GetAction(spName, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Same contract as AddNew: the caller's entity goes to the update procedure and 1 comes back
    ''' unless data access throws.
    ''' </summary>
    Public Shared Function Update(ByVal obj As ImportDetailEntity) As Integer
        spName = "spt_ImportDetail_Update"
        ImportDetailDataAccess.GetAction(spName, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Same contract as AddNew, using the save procedure.
    ''' </summary>
    Public Shared Function Save(ByVal obj As ImportDetailEntity) As Integer
        spName = "spt_ImportDetail_Save"
        ImportDetailDataAccess.GetAction(spName, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Same contract as AddNew, using the delete procedure.
    ''' </summary>
    Public Shared Function Delete(ByVal obj As ImportDetailEntity) As Integer
        spName = "spt_ImportDetail_Delete"
        ImportDetailDataAccess.GetAction(spName, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Loads the full list through GetListHash on every call and checks the key. A Nothing ID makes
    ''' ContainsKey throw, and duplicate IDs in the data make GetListHash throw before any answer.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        Dim hs As Hashtable = GetListHash()
        If hs.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Runs the procedure named spt_ImportDetail_SumTotalPayableAmount through
    ''' ImportDetailDataAccess. It returns 0 only when no rows come back; a DBNull sum makes
    ''' CDbl throw InvalidCastException.
    ''' </summary>
    Public Shared Function GetSumPayableAmount(ByVal ImportID As String, ByVal payableAccount As String, ByVal payableDetail1 As String, ByVal payableDetail2 As String) As Double
        ' A Nothing data set fails at Tables(0) with NullReferenceException. The Catch rethrows
        ' it, so failures reach the caller rather than turning into 0.
        Try
            spName = "spt_ImportDetail_SumTotalPayableAmount"
            Dim arrAr As New ArrayList
            arrAr.Add(New SqlParamValueEntity("@ImportID", ImportID))
            arrAr.Add(New SqlParamValueEntity("@PayableAccount", payableAccount))
            arrAr.Add(New SqlParamValueEntity("@PayableDetail1", payableDetail1))
            arrAr.Add(New SqlParamValueEntity("@PayableDetail2", payableDetail2))
            Dim dt As DataTable = ImportDetailDataAccess.GetActionByAr(spName, arrAr).Tables(0)
            If (dt.Rows.Count > 0) Then
                Return CDbl(dt.Rows(0)(0))
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Filters the cost total by import, cost account and two detail values. For example, a first
    ''' cell of 980.5 returns 980.5, a table with no rows returns 0, and a DBNull cell throws from
    ''' CDbl.
    ''' </summary>
    Public Shared Function GetSumCostAmount(ByVal ImportID As String, ByVal costAccount As String, ByVal costDetail1 As String, ByVal costDetail2 As String) As Double
        Try
            spName = "spt_ImportDetail_SumTotalCostAmount"
            Dim arrAr As New ArrayList
            arrAr.Add(New SqlParamValueEntity("@ImportID", ImportID))
            arrAr.Add(New SqlParamValueEntity("@CostAccount", costAccount))
            arrAr.Add(New SqlParamValueEntity("@CostDetail1", costDetail1))
            arrAr.Add(New SqlParamValueEntity("@CostDetail2", costDetail2))
            Dim dt As DataTable = ImportDetailDataAccess.GetActionByAr(spName, arrAr).Tables(0)
            If (dt.Rows.Count > 0) Then
                Return CDbl(dt.Rows(0)(0))
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function GetSumStockAmount(ByVal ImportID As String, ByVal stockAccount As String, ByVal stockDetail1 As String, ByVal stockDetail2 As String) As Double
        Try
            spName = "spt_ImportDetail_SumTotalStockAmount"
            Dim arrAr As New ArrayList
            arrAr.Add(New SqlParamValueEntity("@ImportID", ImportID))
            arrAr.Add(New SqlParamValueEntity("@StockAccount", stockAccount))
            arrAr.Add(New SqlParamValueEntity("@StockDetail1", stockDetail1))
            arrAr.Add(New SqlParamValueEntity("@StockDetail2", stockDetail2))
            Dim dt As DataTable = ImportDetailDataAccess.GetActionByAr(spName, arrAr).Tables(0)
            If (dt.Rows.Count > 0) Then
                Return CDbl(dt.Rows(0)(0))
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same flow as GetSumCostAmount, with the tax account and detail filters. Any exception,
    ''' including a failed conversion, is rethrown to the caller.
    ''' </summary>
    Public Shared Function GetSumTaxAmount(ByVal ImportID As String, ByVal taxAccount As String, ByVal taxDetail1 As String, ByVal taxDetail2 As String) As Double
        Try
            spName = "spt_ImportDetail_SumTotalTaxAmount"
            Dim arrAr As New ArrayList
            arrAr.Add(New SqlParamValueEntity("@ImportID", ImportID))
            arrAr.Add(New SqlParamValueEntity("@TaxAccount", taxAccount))
            arrAr.Add(New SqlParamValueEntity("@TaxDetail1", taxDetail1))
            arrAr.Add(New SqlParamValueEntity("@TaxDetail2", taxDetail2))
            Dim dt As DataTable = ImportDetailDataAccess.GetActionByAr(spName, arrAr).Tables(0)
            If (dt.Rows.Count > 0) Then
                Return CDbl(dt.Rows(0)(0))
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
