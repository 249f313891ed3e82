' Business layer for export detail records: each method sets an action name and passes it to
' ExportDetailDataAccess, along with an entity, Nothing, or a list of named SQL parameters. It
' then shapes the DataSet that comes back into entities, a table, a hashtable or a single Double.
' Whole-table and key reads go through GetAction. The date-range and sum queries go through
' GetActionByAr with SqlParamValueEntity pairs. Writes pass the caller's entity straight through.
' Both shared fields are thread-static, so each thread keeps its own action name and scratch
' entity, and the methods need no particular call order.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports EntityTier
Imports DataAccessTier
Public Class ExportDetailBus
    ''' <summary>
    ''' Scratch entity used by the key lookups, one per thread; every call overwrites it.
    ''' </summary>
    <ThreadStatic()> Private Shared objEntity As ExportDetailEntity
    ''' <summary>
    ''' Holds the action name for the data access call; each method sets it just before that call,
    ''' so its value only matters during the call.
    ''' </summary>
    <ThreadStatic()> Private Shared strAction As String = String.Empty

    ''' <summary>
    ''' Wraps each getAll row in a new ExportDetailEntity, in the order the table returns them; a
    ''' Nothing DataSet yields an empty list.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim arr As ArrayList = New ArrayList
        strAction = "getAll"
        Dim ds As DataSet
        ds = ExportDetailDataAccess.GetAction(strAction, Nothing)
        If Not ds Is Nothing Then
            Dim rw As DataRow
            Dim it As ExportDetailEntity
            For Each rw In ds.Tables(0).Rows
                it = New ExportDetailEntity(rw)
                arr.Add(it)
            Next
        End If
        Return arr
    End Function

    ''' <summary>
    ''' Returns the first getAll table renamed to ExportDetail; with no DataSet or no table the
    ''' caller gets a new column-less DataTable, never Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim d As New DataTable
        strAction = "getAll"
        Dim ds As DataSet
        ds = ExportDetailDataAccess.GetAction(strAction, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            d = ds.Tables(0)
            d.TableName = "ExportDetail"
            Return d
        End If
        Return d
    End Function
    Public Shared Function ListInTimePeriod(ByVal fromDate As DateTime, ByVal toDate As DateTime) As DataTable
        Dim d As New DataTable
        Dim arr As New ArrayList
        strAction = "listInTimePeriod"
        arr.Add(New SqlParamValueEntity("@fromDate", fromDate))
        arr.Add(New SqlParamValueEntity("@toDate", toDate))
        Dim ds = ExportDetailDataAccess.GetActionByAr(strAction, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            d = ds.Tables(0)
            d.TableName = "ExportDetail"
            Return d
        End If
        Return d
    End Function
    ''' <summary>
    ''' Builds an ID-keyed lookup from the getAll rows; Hashtable.Add throws on a repeated key, so
    ''' this only succeeds when every ID is distinct.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim h As New Hashtable
        strAction = "getAll"
        Dim ds As DataSet
        ds = ExportDetailDataAccess.GetAction("getAll", Nothing)
        If Not ds Is Nothing Then
            Dim rw As DataRow
            Dim it As ExportDetailEntity
            For Each rw In ds.Tables(0).Rows
                it = New ExportDetailEntity(rw)
                h.Add(it.ID, it)
            Next
        End If
        Return h
    End Function

    ''' <summary>
    ''' Unlike GetListTable, this returns Nothing when no table comes back, so callers must check
    ''' for it; the export ID travels on the scratch entity.
    ''' </summary>
    Public Shared Function ListByExportID(ByVal ExportID As String) As DataTable
        strAction = "listByExportID"
        objEntity = New ExportDetailEntity
        objEntity.ExportID = ExportID

        Dim ds As DataSet
        ds = ExportDetailDataAccess.GetAction(strAction, objEntity)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a new entity from the first row, or Nothing when the DataSet is Nothing or its first
    ''' table has no rows.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As ExportDetailEntity
        objEntity = New ExportDetailEntity

        objEntity.ID = ID
        Dim ds As DataSet
        ds = ExportDetailDataAccess.GetAction("getItemByKey", objEntity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New ExportDetailEntity(ds.Tables(0).Rows(0))
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The four write methods differ only in the action name; each returns 1 whatever the data
    ''' access call did, so the result is not a row count.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As ExportDetailEntity) As Integer
        strAction = "addnew"
        ExportDetailDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As ExportDetailEntity) As Integer
        strAction = "update"
        ExportDetailDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As ExportDetailEntity) As Integer
        strAction = "save"
        ExportDetailDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As ExportDetailEntity) As Integer
        strAction = "deleteEntity"
        ExportDetailDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Builds the full hashtable through GetListHash on every call, so each check reads the whole
    ''' table.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        If GetListHash().ContainsKey(ID) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The export ID, account and two detail values go as named parameters; the first cell of the
    ''' first row is converted to Double, and no rows gives 0.
    ''' </summary>
    Public Shared Function GetSumReceivableAmount(ByVal ExportID As String, ByVal receivableAccount As String, ByVal receivableDetail1 As String, ByVal receivableDetail2 As String) As Double
        Try
            strAction = "getSumReceivableAmount"
            Dim arr As New ArrayList
            arr.Add(New SqlParamValueEntity("@ExportID", ExportID))
            arr.Add(New SqlParamValueEntity("@receivableAccount", receivableAccount))
            arr.Add(New SqlParamValueEntity("@receivableDetail1", receivableDetail1))
            arr.Add(New SqlParamValueEntity("@receivableDetail2", receivableDetail2))
            ' Indexes Tables(0) directly, so this expects GetActionByAr to return a DataSet
            ' holding at least one table.
            Dim d As DataTable = ExportDetailDataAccess.GetActionByAr(strAction, arr).Tables(0)
            If d.Rows.Count > 0 Then
                Return CType(d.Rows(0)(0), Double)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Same shape as GetSumReceivableAmount, using the sale account and details and the
    ''' getSumSaleAmount action.
    ''' </summary>
    Public Shared Function GetSumSaleAmount(ByVal ExportID As String, ByVal saleAccount As String, ByVal saleDetail1 As String, ByVal saleDetail2 As String) As Double
        Try
            strAction = "getSumSaleAmount"
            Dim arr As New ArrayList
            arr.Add(New SqlParamValueEntity("@ExportID", ExportID))
            arr.Add(New SqlParamValueEntity("@saleAccount", saleAccount))
            arr.Add(New SqlParamValueEntity("@saleDetail1", saleDetail1))
            arr.Add(New SqlParamValueEntity("@saleDetail2", saleDetail2))
            Dim d As DataTable = ExportDetailDataAccess.GetActionByAr(strAction, arr).Tables(0)
            If d.Rows.Count > 0 Then
                Return CType(d.Rows(0)(0), Double)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Same shape again, for the cost account and details.
    ''' </summary>
    Public Shared Function GetSumCostAmount(ByVal ExportID As String, ByVal costAccount As String, ByVal costDetail1 As String, ByVal costDetail2 As String) As Double
        Try
            strAction = "getSumCostAmount"
            Dim arr As New ArrayList
            arr.Add(New SqlParamValueEntity("@ExportID", ExportID))
            arr.Add(New SqlParamValueEntity("@costAccount", costAccount))
            arr.Add(New SqlParamValueEntity("@costDetail1", costDetail1))
            arr.Add(New SqlParamValueEntity("@costDetail2", costDetail2))
            Dim d As DataTable = ExportDetailDataAccess.GetActionByAr(strAction, arr).Tables(0)
            If d.Rows.Count > 0 Then
                Return CType(d.Rows(0)(0), Double)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Same shape, for the stock account and details.
    ''' </summary>
    Public Shared Function GetSumStockAmount(ByVal ExportID As String, ByVal stockAccount As String, ByVal stockDetail1 As String, ByVal stockDetail2 As String) As Double
        Try
            strAction = "getSumStockAmount"
            Dim arr As New ArrayList
            arr.Add(New SqlParamValueEntity("@ExportID", ExportID))
            arr.Add(New SqlParamValueEntity("@stockAccount", stockAccount))
            arr.Add(New SqlParamValueEntity("@stockDetail1", stockDetail1))
            arr.Add(New SqlParamValueEntity("@stockDetail2", stockDetail2))
            Dim d As DataTable = ExportDetailDataAccess.GetActionByAr(strAction, arr).Tables(0)
            If d.Rows.Count > 0 Then
                Return CType(d.Rows(0)(0), Double)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Same shape, for the tax account and details.
    ''' </summary>
    Public Shared Function GetSumTaxAmount(ByVal ExportID As String, ByVal taxAccount As String, ByVal taxDetail1 As String, ByVal taxDetail2 As String) As Double
        Try
            strAction = "getSumTaxAmount"
            Dim arr As New ArrayList
            arr.Add(New SqlParamValueEntity("@ExportID", ExportID))
            arr.Add(New SqlParamValueEntity("@taxAccount", taxAccount))
            arr.Add(New SqlParamValueEntity("@taxDetail1", taxDetail1))
            arr.Add(New SqlParamValueEntity("@taxDetail2", taxDetail2))
            Dim d As DataTable = ExportDetailDataAccess.GetActionByAr(strAction, arr).Tables(0)
            If d.Rows.Count > 0 Then
                Return CType(d.Rows(0)(0), Double)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function
End Class
