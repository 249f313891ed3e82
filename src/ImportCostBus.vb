' Business layer over ImportCostDataAccess. Most methods name a procedure and pass either an
' ImportCostEntity (GetAction) or an ArrayList of SqlParamValueEntity name/value pairs
' (GetActionByAr). They then shape the returned DataSet into an ArrayList, Hashtable, DataTable,
' single entity, Double or a fixed integer. Reads turn rows into entities through the
' ImportCostEntity(DataRow) constructor, while writes hand the caller's entity straight to data
' access. isExist is built on GetListHash; the other methods do not depend on each other or on
' call order.
Imports DataAccessTier
Imports EntityTier
''' <summary>
''' All members are Shared, so the class is used without an instance. objImportCost and
''' spName are one per thread, and each method overwrites spName with the
''' procedure it runs.
''' </summary>
Public Class ImportCostBus
    ''' <summary>
    ''' Scratch entity that ListByimportID and GetItemByKey fill with a key and pass to GetAction;
    ''' being ThreadStatic, one thread cannot replace it between another thread's assignment and
    ''' use.
    ''' </summary>
    <ThreadStatic()> Private Shared objImportCost As ImportCostEntity
    <ThreadStatic()> Private Shared spName As String = String.Empty
    ''' <summary>
    ''' Wraps each row of the first result table in an ImportCostEntity, in row order. A Nothing
    ''' data set gives an empty list rather than Nothing, and a non-null data set must hold at least
    ''' one table.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim result As New ArrayList
        spName = "spt_ImportCost_SelImportCost"
        Dim ds As DataSet = ImportCostDataAccess.GetAction(spName, Nothing)
        If Not (ds Is Nothing) Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New ImportCostEntity(dr)
                result.Add(obj)
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the first table renamed, or a new DataTable with no columns when nothing comes back,
    ''' so callers never receive Nothing here, unlike ListByimportID.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        spName = "spt_ImportCost_SelImportCost"
        Dim ds As DataSet = ImportCostDataAccess.GetAction(spName, Nothing)
        If (Not (ds Is Nothing)) AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = "spt_ImportCost_SelImportCost"
            Return dt
        End If

        Return dt
    End Function

    Public Shared Function ListInTimePeriod(ByVal fromdate As DateTime, ByVal todate As DateTime) As DataTable
        Dim dt As New DataTable
        spName = "spt_ImportCost_Date"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@fromdate", fromdate))
        arr.Add(New SqlParamValueEntity("@todate", todate))
        Dim ds As DataSet = ImportCostDataAccess.GetActionByAr(spName, arr)
        If (Not (ds Is Nothing)) AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = "spt_ImportCost_SelImportCost"
            Return dt
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Keys each entity by its ID. Hashtable.Add throws ArgumentException on a repeated key and
    ''' ArgumentNullException on a Nothing key, so the rows must carry distinct, non-null IDs.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim result As New Hashtable
        spName = "spt_ImportCost_SelImportCost"
        Dim ds As DataSet = ImportCostDataAccess.GetAction("spt_ImportCost_SelImportCost", Nothing)
        If Not (ds Is Nothing) Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New ImportCostEntity(dr)
                result.Add(obj.ID, obj)
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns Nothing, not an empty table, when there is no result, so callers must test before
    ''' reading Rows.
    ''' </summary>
    Public Shared Function ListByimportID(ByVal importID As String) As DataTable
        spName = "spt_ImportCost_SelByImportID"
        objImportCost = New ImportCostEntity

        objImportCost.ImportID = importID
        Dim ds As DataSet = ImportCostDataAccess.GetAction(spName, objImportCost)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Only the first returned row becomes the entity, and any further rows for the same ID are
    ''' ignored. It returns Nothing when there is no data set or the first table is empty.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As ImportCostEntity
        objImportCost = New ImportCostEntity
        objImportCost.ID = ID
        Dim ds As DataSet = ImportCostDataAccess.GetAction("spt_ImportCost_SelItem", objImportCost)
        If Not (ds Is Nothing) AndAlso ds.Tables(0).Rows.Count > 0 Then
            Dim obj As New ImportCostEntity(ds.Tables(0).Rows(0))
            Return obj
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The data set from GetAction is discarded and 1 comes back whenever no exception escapes, so
    ''' the value never counts affected rows; failures reach the caller only as exceptions.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As ImportCostEntity) As Integer
        spName = "spt_ImportCost_Add"
        ImportCostDataAccess.GetAction(spName, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Same contract as AddNew: 1 on any non-throwing call, with the whole entity handed to the
    ''' update procedure.
    ''' </summary>
    Public Shared Function Update(ByVal obj As ImportCostEntity) As Integer
        spName = "spt_ImportCost_Update"
        ImportCostDataAccess.GetAction(spName, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Same contract as AddNew, running the save procedure with the caller's entity.
    ''' </summary>
    Public Shared Function Save(ByVal obj As ImportCostEntity) As Integer
        spName = "spt_ImportCost_Save"
        ImportCostDataAccess.GetAction(spName, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Same contract as AddNew; which entity fields the delete procedure uses depends on data
    ''' access.
    ''' </summary>
    Public Shared Function Delete(ByVal obj As ImportCostEntity) As Integer
        spName = "spt_ImportCost_Delete"
        ImportCostDataAccess.GetAction(spName, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Reloads every row through GetListHash on each call and tests the key. A duplicate ID in the
    ''' data makes this throw instead of answering, and a Nothing ID makes ContainsKey throw
    ''' ArgumentNullException.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        Dim hs As Hashtable = GetListHash()
        If hs.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Returns the first cell of the first row as Double. For example, a cell holding 1250.75
    ''' yields 1250.75, and an empty table yields 0. A DBNull cell makes CDbl throw
    ''' InvalidCastException, and a Nothing data set fails at Tables(0); the Catch rethrows both to
    ''' the caller.
    ''' </summary>
    Public Shared Function GetSumPayableAmount(ByVal ImportID As String, ByVal payableAccount As String, ByVal payableDetail1 As String, ByVal payableDetail2 As String) As Double
        Try
            spName = "spt_ImportCost_SumTotalPayableAmount"
            Dim arrAr As New ArrayList
            arrAr.Add(New SqlParamValueEntity("@ImportID", ImportID))
            arrAr.Add(New SqlParamValueEntity("@PayableAccount", payableAccount))
            arrAr.Add(New SqlParamValueEntity("@PayableDetail1", payableDetail1))
            arrAr.Add(New SqlParamValueEntity("@PayableDetail2", payableDetail2))
            Dim dt As DataTable = ImportCostDataAccess.GetActionByAr(spName, arrAr).Tables(0)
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
            spName = "spt_ImportCost_SumTotalStockAmount"
            Dim arrAr As New ArrayList
            arrAr.Add(New SqlParamValueEntity("@ImportID", ImportID))
            arrAr.Add(New SqlParamValueEntity("@StockAccount", stockAccount))
            arrAr.Add(New SqlParamValueEntity("@StockDetail1", stockDetail1))
            arrAr.Add(New SqlParamValueEntity("@StockDetail2", stockDetail2))
            Dim dt As DataTable = ImportCostDataAccess.GetActionByAr(spName, arrAr).Tables(0)
            If (dt.Rows.Count > 0) Then
                Return CDbl(dt.Rows(0)(0))
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function GetSumTaxAmount(ByVal ImportID As String, ByVal taxAccount As String, ByVal taxDetail1 As String, ByVal taxDetail2 As String) As Double
        Try
            spName = "spt_ImportCost_SumTotalTaxAmount"
            Dim arrAr As New ArrayList
            arrAr.Add(New SqlParamValueEntity("@ImportID", ImportID))
            arrAr.Add(New SqlParamValueEntity("@TaxAccount", taxAccount))
            arrAr.Add(New SqlParamValueEntity("@TaxDetail1", taxDetail1))
            arrAr.Add(New SqlParamValueEntity("@TaxDetail2", taxDetail2))
            Dim dt As DataTable = ImportCostDataAccess.GetActionByAr(spName, arrAr).Tables(0)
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
