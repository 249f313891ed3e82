' Wraps SaleReturnDetailDataAccess for sale return detail rows. Each Shared function names an
' action string and, when needed, fills a probe entity or a list of SqlParamValueEntity pairs. It
' then calls GetAction or GetActionByAr and turns the returned DataSet into an ArrayList,
' Hashtable, DataTable, single entity or Double. The list reads share the action "GetList", and
' keyed reads send an entity with only the searched field set. The write functions discard what
' the data layer returns. The only state is the two per-thread fields, and no function needs
' another to have run first.
Imports DataAccessTier
Imports EntityTier


''' <summary>
''' Every member is Shared; this class keeps one copy of objDtl and sqlStr per thread.
''' Each call overwrites them, and objDtl holds the last entity a lookup on that thread
''' built.
''' </summary>
Public Class SaleReturnDetailBus

    ''' <summary>
    ''' Holds the probe entity built by ListBySaleReturnID or GetItemByKey, with only the searched
    ''' field set. It is not the entity handed back to the caller.
    ''' </summary>
    <ThreadStatic()> Private Shared objDtl As SaleReturnDetailEntity
    ''' <summary>
    ''' Every function that reads sqlStr assigns it first. That matters because a ThreadStatic
    ''' initializer runs only on the thread that initializes the type, so other threads start with
    ''' Nothing.
    ''' </summary>
    <ThreadStatic()> Private Shared sqlStr As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim arr As New ArrayList
        sqlStr = "GetList"
        Dim ds As DataSet = SaleReturnDetailDataAccess.GetAction(sqlStr, Nothing)
        If ds Is Nothing = False Then
            Dim drow As DataRow
            Dim objEntity As SaleReturnDetailEntity
            ' Rows become entities one to one, in the order the first table returns them. A
            ' Nothing data set yields an empty list, but a data set that has no table makes
            ' Tables(0) throw.
            For Each drow In ds.Tables(0).Rows
                objEntity = New SaleReturnDetailEntity(drow)
                arr.Add(objEntity)
            Next
        End If
        Return arr
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim tblTmp As New DataTable
        sqlStr = "GetList"
        Dim dts As DataSet = SaleReturnDetailDataAccess.GetAction(sqlStr, Nothing)
        If dts Is Nothing = False AndAlso dts.Tables.Count > 0 Then
            tblTmp = dts.Tables(0)
            ' The first table is renamed in place, so its name also changes inside the returned
            ' data set. When nothing comes back, the caller gets a new empty, unnamed DataTable
            ' rather than Nothing.
            tblTmp.TableName = "SaleReturnDetail"
            Return tblTmp
        End If
        Return tblTmp
    End Function

    ''' <summary>
    ''' Liệt kê các cuộn vải bán trong khoảng thời gian
    ''' </summary>
    Public Shared Function ListInTimePeriod(
        ByVal fromDate As DateTime,
        ByVal toDate As DateTime) As DataTable

        Dim tblTmp As New DataTable
        sqlStr = "ListInTimePeriod"
        'Gan tham so
        Dim lstValue As New ArrayList
        ' Both bounds go to the data layer exactly as given, time of day included, so whether the
        ' range is inclusive is settled there.
        lstValue.Add(New SqlParamValueEntity("@FromDate", fromDate))
        lstValue.Add(New SqlParamValueEntity("@ToDate", toDate))
        Dim dts As DataSet = SaleReturnDetailDataAccess.GetActionByAr(sqlStr, lstValue)
        ' Same fallback as GetListTable: the caller gets an empty table, never Nothing.
        If dts Is Nothing = False AndAlso dts.Tables.Count > 0 Then
            tblTmp = dts.Tables(0)
            tblTmp.TableName = "SaleReturnDetail"
            Return tblTmp
        End If
        Return tblTmp
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim hstbl As New Hashtable
        sqlStr = "GetList"
        ' The literal "GetList" is passed instead of sqlStr, and both hold the same text here.
        Dim ds As DataSet = SaleReturnDetailDataAccess.GetAction("GetList", Nothing)
        If ds Is Nothing = False Then
            Dim drow As DataRow
            Dim objEntity As SaleReturnDetailEntity
            For Each drow In ds.Tables(0).Rows
                objEntity = New SaleReturnDetailEntity(drow)
                ' Hashtable.Add throws ArgumentException when two rows share an ID and
                ' ArgumentNullException when an ID is Nothing. Either way the whole call fails
                ' instead of keeping one entry.
                hstbl.Add(objEntity.ID, objEntity)
            Next
        End If
        Return hstbl
    End Function

    Public Shared Function ListBySaleReturnID(SaleReturnID As String) As DataTable
        sqlStr = "ListBySaleReturnID"
        ' The search value travels in an otherwise default entity, and objDtl keeps that entity
        ' after the call.
        objDtl = New SaleReturnDetailEntity
        objDtl.SaleReturnID = SaleReturnID
        Dim ds As DataSet = SaleReturnDetailDataAccess.GetAction(sqlStr, objDtl)
        ' Unlike GetListTable, this returns Nothing when no table comes back and leaves the table
        ' name unchanged, so callers must test for Nothing.
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return Nothing
    End Function

    Public Shared Function GetItemByKey(ID As String) As SaleReturnDetailEntity
        objDtl = New SaleReturnDetailEntity()
        objDtl.ID = ID
        ' This leaves sqlStr untouched. Tables(0) is read without checking the table count, so a
        ' data set with no table throws.
        Dim ds As DataSet = SaleReturnDetailDataAccess.GetAction("GetItemByKey", objDtl)
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            ' Only the first row is used, and zero rows gives Nothing.
            Return New SaleReturnDetailEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(obj As SaleReturnDetailEntity) As Int32
        sqlStr = "AddNew"
        SaleReturnDetailDataAccess.GetAction(sqlStr, obj)
        ' The result of GetAction is dropped and 1 comes back whatever happened, so the value
        ' carries no row count. A failure reaches the caller only if the data layer throws.
        Return 1
    End Function

    Public Shared Function Update(obj As SaleReturnDetailEntity) As Int32
        sqlStr = "UpdateBy"
        SaleReturnDetailDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function
    Public Shared Function Save(obj As SaleReturnDetailEntity) As Int32
        ' Update and Save differ only in the action name sent, and both return the same fixed 1.
        sqlStr = "SaveBy"
        SaleReturnDetailDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function

    Public Shared Function Delete(obj As SaleReturnDetailEntity) As Int32
        sqlStr = "DeleteBy"
        SaleReturnDetailDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function

    Public Shared Function isExist(ID As String) As Boolean
        ' The entire list is fetched and hashed on every check, so cost grows with the table. A
        ' duplicate ID anywhere makes GetListHash throw instead of answering.
        If GetListHash().ContainsKey(ID) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Lấy số tiền phải thu của khách hàng
    ''' </summary>
    Public Shared Function GetSumPayableAmount(
        ByVal SaleReturnID As String,
        ByVal payableAccount As String,
        ByVal payableDetail1 As String,
        ByVal payableDetail2 As String
    ) As Double
        Try
            sqlStr = "GetSumPayableAmount"
            Dim param As New ArrayList
            param.Add(New SqlParamValueEntity("@SaleReturnID", SaleReturnID))
            param.Add(New SqlParamValueEntity("@PayableAccount", payableAccount))
            param.Add(New SqlParamValueEntity("@PayableDetail1", payableDetail1))
            param.Add(New SqlParamValueEntity("@PayableDetail2", payableDetail2))
            ' .Tables(0) is chained straight onto GetActionByAr, so a Nothing data set raises
            ' NullReferenceException, which the Catch below rethrows.
            Dim table = SaleReturnDetailDataAccess.GetActionByAr(sqlStr, param).Tables(0)

            If table.Rows.Count > 0 Then
                ' The first cell is converted to Double by late binding. A Decimal 1500 becomes
                ' 1500.0, while a DBNull cell throws InvalidCastException.
                Return table.Rows(0)(0)
            End If
            ' Zero rows yields 0, which callers cannot tell apart from a real total of zero.
            Return 0
        Catch ex As Exception
            ' Throw ex rethrows the same exception object, but its stack trace restarts at this
            ' line.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Lấy giá vốn giá bán hàng bị trả lại 
    ''' </summary>
    Public Shared Function GetSumCostAmount(
        ByVal SaleReturnID As String,
        ByVal costAccount As String,
        ByVal costDetail1 As String,
        ByVal costDetail2 As String
    ) As Double
        Try
            sqlStr = "GetSumCostAmount"
            Dim param As New ArrayList
            param.Add(New SqlParamValueEntity("@SaleReturnID", SaleReturnID))
            param.Add(New SqlParamValueEntity("@CostAccount", costAccount))
            param.Add(New SqlParamValueEntity("@CostDetail1", costDetail1))
            param.Add(New SqlParamValueEntity("@CostDetail2", costDetail2))
            ' Same four-parameter shape as GetSumPayableAmount, with @Cost names. Those names must
            ' match what the data layer expects for this action.
            Dim table = SaleReturnDetailDataAccess.GetActionByAr(sqlStr, param).Tables(0)

            If table.Rows.Count > 0 Then
                ' The first cell converts to Double as in GetSumPayableAmount: DBNull throws and
                ' no rows gives 0.
                Return table.Rows(0)(0)
            End If
            Return 0
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Lấy số tiền hàng nhập kho , hàng bị trả lại 
    ''' </summary>
    Public Shared Function GetSumStockAmount(
        ByVal SaleReturnID As String,
        ByVal stockAccount As String,
        ByVal stockDetail1 As String,
        ByVal stockDetail2 As String
    ) As Double
        Try
            sqlStr = "GetSumStockAmount"
            Dim param As New ArrayList
            param.Add(New SqlParamValueEntity("@SaleReturnID", SaleReturnID))
            param.Add(New SqlParamValueEntity("@StockAccount", stockAccount))
            param.Add(New SqlParamValueEntity("@StockDetail1", stockDetail1))
            param.Add(New SqlParamValueEntity("@StockDetail2", stockDetail2))
            ' Same shape again, with @Stock parameter names, and the same Nothing and DBNull
            ' behaviour.
            Dim table = SaleReturnDetailDataAccess.GetActionByAr(sqlStr, param).Tables(0)

            If table.Rows.Count > 0 Then
                Return table.Rows(0)(0)
            End If
            Return 0
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Lấy tiền thuế hàng bán bị trả lại 
    ''' </summary>
    Public Shared Function GetSumTaxAmount(
        ByVal SaleReturnID As String,
        ByVal taxAccount As String,
        ByVal taxDetail1 As String,
        ByVal taxDetail2 As String
    ) As Double
        Try
            sqlStr = "GetSumTaxAmount"
            Dim param As New ArrayList
            param.Add(New SqlParamValueEntity("@SaleReturnID", SaleReturnID))
            param.Add(New SqlParamValueEntity("@TaxAccount", taxAccount))
            param.Add(New SqlParamValueEntity("@TaxDetail1", taxDetail1))
            param.Add(New SqlParamValueEntity("@TaxDetail2", taxDetail2))
            ' Same shape with @Tax parameter names. A missing data set surfaces as
            ' NullReferenceException.
            Dim table = SaleReturnDetailDataAccess.GetActionByAr(sqlStr, param).Tables(0)

            If table.Rows.Count > 0 Then
                Return table.Rows(0)(0)
            End If
            Return 0
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Lấy số tiền hàng bán bị trả lại 
    ''' </summary>
    Public Shared Function GetSumSaleReturnAmount(
        ByVal SaleReturnID As String,
        ByVal saleReturnAccount As String,
        ByVal saleReturnDetail1 As String,
        ByVal saleReturnDetail2 As String
    ) As Double
        Try
            sqlStr = "GetSumSaleReturnAmount"
            Dim param As New ArrayList
            param.Add(New SqlParamValueEntity("@SaleReturnID", SaleReturnID))
            param.Add(New SqlParamValueEntity("@SaleReturnAccount", saleReturnAccount))
            param.Add(New SqlParamValueEntity("@SaleReturnDetail1", saleReturnDetail1))
            param.Add(New SqlParamValueEntity("@SaleReturnDetail2", saleReturnDetail2))
            ' Same shape with @SaleReturn parameter names, where @SaleReturnID and
            ' @SaleReturnAccount are distinct values.
            Dim table = SaleReturnDetailDataAccess.GetActionByAr(sqlStr, param).Tables(0)

            If table.Rows.Count > 0 Then
                Return table.Rows(0)(0)
            End If
            Return 0
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
