' Wraps stored-procedure calls for accounting and inventory figures in shared functions. Each
' function that reaches the data layer sets the per-thread procedure name, builds its parameters,
' makes one data-layer call and reduces the returned DataSet to a number, a table, a flag or a
' fixed status code. There are two call shapes: GetAction takes parallel name and value arrays,
' and GetActionByAr takes an ArrayList of SqlParamValueEntity pairs. The functions never call each
' other, and the ThreadStatic fields are overwritten before each call, so no call order is needed.
' Error handling comes in two forms: some functions show a message box and return a fallback
' value, and the rest rethrow the exception to the caller.
Imports EntityTier
Imports DataAccessTier
''' <summary>
''' Every member is Shared, so callers use the class name directly and no instance is ever created.
''' </summary>
Public Class GlobalBus
    ''' <summary>
    ''' Per-thread state. Each method overwrites strStore, and the GetAction callers also overwrite
    ''' these arrays, right before the data-layer call. Names and values are paired by position, so
    ''' both arrays must have the same length and order.
    ''' </summary>
    <ThreadStatic()> Private Shared strParamName() As String, objValue() As Object
    ''' <summary>
    ''' A ThreadStatic initializer runs only on the first thread that touches the class, so on any
    ''' other thread strStore starts as Nothing. Every function that calls the data layer assigns
    ''' strStore before the call, so the starting value is never read.
    ''' </summary>
    <ThreadStatic()> Private Shared strStore As String = String.Empty

    ''' <summary>
    ''' Returns the first cell of the first table from maGetSumAllOpenDebit for the year, or 0 when
    ''' the data layer returns Nothing. There is no Try block, so an empty table (failing at
    ''' Rows(0)) or a DBNull cell (failing the conversion to Double) throws straight to the caller.
    ''' </summary>
    Public Shared Function getSumAllOpenDebit(ByVal year As Integer) As Double
        strStore = "maGetSumAllOpenDebit"
        ' An array declared with upper bound 0 has exactly one slot. The locals are then assigned
        ' to the shared fields, so each field and its local refer to the same array.
        Dim d As DataSet, ar(0) As String, ob(0) As Object
        ar(0) = "@year"
        strParamName = ar
        ob(0) = year
        objValue = ob
        ' GetAction receives the shared fields. Because the fields are ThreadStatic, a call on
        ' another thread cannot swap in its own names or values while this call is running.
        d = GlobalDataAccess.GetAction(strStore, strParamName, objValue)
        If d Is Nothing Then
            Return 0
        Else
            ' The cell comes back as Object and is converted to Double by late-bound conversion,
            ' so an integer or decimal sum from the procedure, such as 1500.25, comes back
            ' unchanged as a Double.
            Return d.Tables(0).Rows(0)(0)
        End If
    End Function
    ''' <summary>
    ''' Same steps and same edge cases as getSumAllOpenDebit, but it calls the credit procedure,
    ''' maGetSumAllOpenCredit.
    ''' </summary>
    Public Shared Function getSumAllOpenCredit(ByVal year As Integer) As Double
        strStore = "maGetSumAllOpenCredit"
        Dim d As DataSet, ar(0) As String, ob(0) As Object
        ar(0) = "@year"
        strParamName = ar
        ob(0) = year
        objValue = ob
        d = GlobalDataAccess.GetAction(strStore, strParamName, objValue)
        If d Is Nothing Then
            Return 0
        Else
            Return d.Tables(0).Rows(0)(0)
        End If
    End Function
    Public Shared Function getSumAllOpenDebitCurrency(ByVal currencyID As String, ByVal year As Integer) As Double
        strStore = "maGetSumAllOpenDebitCurrency"
        ' Upper bound 1 gives two slots in each array, one for each parameter.
        Dim d As DataSet, ar(1) As String, ob(1) As Object
        ar(0) = "@year"
        ar(1) = "@currencyID"
        strParamName = ar
        ob(0) = year
        ob(1) = currencyID
        objValue = ob
        d = GlobalDataAccess.GetAction(strStore, strParamName, objValue)
        If d Is Nothing Then
            Return 0
        Else
            Return d.Tables(0).Rows(0)(0)
        End If
    End Function
    Public Shared Function getSumAllOpenCreditCurrency(ByVal currencyID As String, ByVal year As Integer) As Double
        strStore = "maGetSumAllOpenCreditCurrency"
        Dim d As DataSet, ar(1) As String, ob(1) As Object
        ar(0) = "@year"
        ar(1) = "@currencyID"
        strParamName = ar
        ob(0) = year
        ob(1) = currencyID
        objValue = ob
        d = GlobalDataAccess.GetAction(strStore, strParamName, objValue)
        If d Is Nothing Then
            Return 0
        Else
            Return d.Tables(0).Rows(0)(0)
        End If
    End Function
    Public Shared Function getNewNumberOtherTrans(ByVal transTypeID As Integer, ByVal month As Integer, ByVal year As Integer) As String
        Return String.Empty
    End Function
    '<summary>
    ' Lay thong tin chi tiet cua 1 chung tu nhap 
    '</summary>
    Public Shared Function getInvoiceDetail_impdt_impcost(ByVal InvoiceID As String) As DataTable
        ' Returns the first table from maspGetInvoiceDetail_impdt_impcost for one invoice. It
        ' returns Nothing when the data layer returns Nothing or a DataSet with no tables, so
        ' callers must check for Nothing before reading rows.
        Try
            strStore = "maspGetInvoiceDetail_impdt_impcost"
            ' Array literals replace the shared fields with new one-element arrays, so nothing
            ' left from an earlier call on this thread reaches this one.
            strParamName = New String() {"@invoiceID"}
            objValue = New Object() {InvoiceID}
            Dim dstData As DataSet = GlobalDataAccess.GetAction(strStore, strParamName, objValue)
            ' AndAlso short-circuits, so Tables.Count is read only when dstData is not Nothing.
            If dstData IsNot Nothing AndAlso dstData.Tables.Count > 0 Then
                Return dstData.Tables(0)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' Any exception, including one raised inside the data layer, is shown in full in a
            ' modal box and then turned into a Nothing result. A caller therefore cannot tell a
            ' failure from an empty result.
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function
    '----------------------------------------------------------
    '<summary>
    ' Lay thong tin chi tiet cua 1 chung tu nhap 
    '</summary>
    Public Shared Function getImportDetailByInvoiceID(ByVal InvoiceID As String) As DataTable
        ' Same contract as getInvoiceDetail_impdt_impcost (first table, or Nothing on empty or
        ' error), but it reads maspGetImportByInvoiceID.
        Try
            strStore = "maspGetImportByInvoiceID"
            strParamName = New String() {"@invoiceID"}
            objValue = New Object() {InvoiceID}
            Dim dstData As DataSet = GlobalDataAccess.GetAction(strStore, strParamName, objValue)
            If dstData IsNot Nothing AndAlso dstData.Tables.Count > 0 Then
                Return dstData.Tables(0)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Looks up detail rows by import ID rather than invoice ID. Otherwise it follows the same
    ''' first-table-or-Nothing contract and shows a message box on error.
    ''' </summary>
    Public Shared Function getImportDetailByImportID(ByVal importID As String) As DataTable
        Try
            strStore = "maspGetImportDetailByImportID"
            strParamName = New String() {"@importID"}
            objValue = New Object() {importID}
            Dim dstData As DataSet = GlobalDataAccess.GetAction(strStore, strParamName, objValue)
            If dstData IsNot Nothing AndAlso dstData.Tables.Count > 0 Then
                Return dstData.Tables(0)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function

    '----------------------------------------------------------

    Public Shared Function DeleteInvoiceImportDetailByImportID(ByVal importID As String, ByVal invoiceID As String) As Integer
        ' Runs maspDeleteInvoiceImportDetailByImportID and discards any DataSet it returns. A
        ' result of 1 therefore means only that no exception occurred, not that any row was
        ' removed.
        Try
            strStore = "maspDeleteInvoiceImportDetailByImportID"
            ' Names and values are paired by index: @importID goes with importID and @invoiceID
            ' goes with invoiceID.
            strParamName = New String() {"@importID", "@invoiceID"}
            objValue = New Object() {importID, invoiceID}
            GlobalDataAccess.GetAction(strStore, strParamName, objValue)
            Return 1
        Catch ex As Exception
            ' After the message box the function reaches End Function without a Return, so VB
            ' returns the Integer default of 0. That 0 is the only failure signal the caller
            ' receives.
            MsgBox(ex.ToString)
        End Try
    End Function

    '<summary>
    ' Lay thoi gian hien tai.
    ' Hàm getServerDateTime là hàm chung nhất cho mọi ứng dụng, LƯU Ý : đây là hàm 
    ' lấy giờ của server nhưng không hề có tham số nào, vì vậy bạn chỉ có chép qua
    ' và chuyển nội dung hàm, không cần sửa bất cứ cái gì.
    '</summary>
    Public Shared Function getServerDatetime() As DateTime
        ' Reads the current date and time from the database server through a procedure with no
        ' parameters. Server time is the same for every client, whereas Now() depends on each
        ' machine's clock. When the data layer returns Nothing, the function falls back to the
        ' local date.
        Try
            strStore = "maspGetServerDatetime"
            ' Nothing is passed for both arrays because the procedure takes no parameters. The
            ' shared name and value fields are not touched by this function.
            Dim dstData As DataSet = GlobalDataAccess.GetAction(strStore, Nothing, Nothing)
            If dstData Is Nothing Then
                ' .Date drops the time part, so the fallback is midnight of the client's current
                ' day rather than the current moment.
                Return Now().Date
            Else
                ' CType fails when the cell is DBNull or not a date, and that failure lands in the
                ' Catch below.
                Return CType(dstData.Tables(0).Rows(0)(0), DateTime)
            End If
        Catch ex As Exception
            ' No Return follows the message box, so the function yields the default Date value
            ' instead of a real time.
            MsgBox(ex.ToString)
        End Try
    End Function
    'Doi tuong can lay
    Public Shared Function getBalanceObjectByString(ByVal accountID As String, ByVal detail1ID As String, ByVal detail2ID As String, ByVal currencyID As String, ByVal toDate As Date, Optional ByVal debitAmount As Double = 0, Optional ByVal creditAmount As Double = 0) As String
        ' Builds an ArrayList of name/value entities for GetActionByAr and leaves the shared array
        ' fields unchanged. It returns the first cell of the first table as text. Appending
        ' String.Empty with & turns a DBNull cell into an empty string instead of raising an
        ' exception.
        Try
            strStore = "maspGetBalanceObjectByString"
            ' Each entity carries its own name next to its value, so names and values cannot drift
            ' apart the way two parallel arrays can.
            Dim ar As New ArrayList
            ar.Add(New SqlParamValueEntity("@accountID", accountID))
            ar.Add(New SqlParamValueEntity("@detail1ID", detail1ID))
            ar.Add(New SqlParamValueEntity("@detail2ID", detail2ID))
            ar.Add(New SqlParamValueEntity("@currencyID", currencyID))
            ' toDate is passed as a Date, and the two amounts are passed as Doubles. When the
            ' caller omits the amounts, both are sent as 0.
            ar.Add(New SqlParamValueEntity("@toDate", toDate))
            ar.Add(New SqlParamValueEntity("@debitAmount", debitAmount))
            ar.Add(New SqlParamValueEntity("@creditAmount", creditAmount))
            Dim ds As DataSet = GlobalDataAccess.GetActionByAr(strStore, ar)
            ' An empty first table is not checked here. Rows(0) then throws, and the Catch shows
            ' the error and returns String.Empty.
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                Return ds.Tables(0).Rows(0)(0) & String.Empty
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return String.Empty
        End Try
    End Function


    '<summary>
    '   Lấy chi tiết hóa đơn xuất
    '</summary>
    Public Shared Function getInvoiceDetail_expdt(ByVal InvoiceID As String) As DataTable
        ' Export-side counterpart of getInvoiceDetail_impdt_impcost. It returns the first table of
        ' maspGetInvoiceDetail_expdt, or Nothing when there are no tables or on error, after a
        ' message box.
        Try
            strStore = "maspGetInvoiceDetail_expdt"
            strParamName = New String() {"@invoiceID"}
            objValue = New Object() {InvoiceID}
            Dim dstData As DataSet = GlobalDataAccess.GetAction(strStore, strParamName, objValue)
            If dstData IsNot Nothing AndAlso dstData.Tables.Count > 0 Then
                Return dstData.Tables(0)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads maspGetExportByInvoiceID with one invoice ID. It returns the first table, or Nothing
    ''' on empty or error, with the same message-box handling as the import lookups.
    ''' </summary>
    Public Shared Function getExportDetailByInvoiceID(ByVal InvoiceID As String) As DataTable
        Try
            strStore = "maspGetExportByInvoiceID"
            strParamName = New String() {"@invoiceID"}
            objValue = New Object() {InvoiceID}
            Dim dstData As DataSet = GlobalDataAccess.GetAction(strStore, strParamName, objValue)
            If dstData IsNot Nothing AndAlso dstData.Tables.Count > 0 Then
                Return dstData.Tables(0)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Looks up export detail by export ID and follows the same first-table-or-Nothing contract as
    ''' getExportDetailByInvoiceID.
    ''' </summary>
    Public Shared Function getExportDetailByExportID(ByVal exportID As String) As DataTable
        Try
            strStore = "maspGetExportDetailByExportID"
            strParamName = New String() {"@exportID"}
            objValue = New Object() {exportID}
            Dim dstData As DataSet = GlobalDataAccess.GetAction(strStore, strParamName, objValue)
            If dstData IsNot Nothing AndAlso dstData.Tables.Count > 0 Then
                Return dstData.Tables(0)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function

    '<summary> Xoa invoice export detail</summary>
    Public Shared Function DeleteInvoiceExportDetailByExportID(ByVal exportID As String, ByVal invoiceID As String) As Integer
        ' Returns 1 once the delete call returns. When an exception is caught and shown, it
        ' returns 0, the Integer default, because the Catch has no Return. Anything the procedure
        ' returns is ignored.
        Try
            strStore = "maspDeleteInvoiceExportDetailByExportID"
            strParamName = New String() {"@exportID", "@invoiceID"}
            objValue = New Object() {exportID, invoiceID}
            GlobalDataAccess.GetAction(strStore, strParamName, objValue)
            Return 1
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Reads one stock quantity for a product in a store between two dates. An empty first table
    ''' gives 0; otherwise the first cell converts to Double. This group of functions shows no
    ''' message box and rethrows every failure to the caller.
    ''' </summary>
    Public Shared Function GetQuantityInventory(ByVal ProductID As String, ByVal StoreID As String, ByVal fromDate As Date, ByVal toDate As Date) As Double
        Try
            strStore = "maGetInventoryByCondition"
            Dim ar As New ArrayList
            ar.Add(New SqlParamValueEntity("@productID", ProductID))
            ar.Add(New SqlParamValueEntity("@storeID", StoreID))
            ar.Add(New SqlParamValueEntity("@fromDate", fromDate))
            ar.Add(New SqlParamValueEntity("@toDate", toDate))
            ' Chaining .Tables(0) onto the call means that a Nothing DataSet or a DataSet with no
            ' tables fails on this line and goes to the Catch.
            Dim dtTable As DataTable = GlobalDataAccess.GetActionByAr(strStore, ar).Tables(0)
            If dtTable.Rows.Count > 0 Then
                Return dtTable.Rows(0)(0)
            Else
                Return 0
            End If
        Catch ex As Exception
            ' Rethrows the caught exception object, so the caller sees the original exception type
            ' and message.
            Throw ex
        End Try
    End Function

    '<summary>
    '     Lay so luong y/c xuat/tra lai'' tu chung tu xuat xac dinh
    '</summary>
    Public Shared Function GetOutQuantityExportID(ByVal ProductID As String, ByVal StoreID As String, ByVal ExportID As String) As Double
        ' Same shape as GetQuantityInventory, but keyed by product, store and one export document
        ' ID instead of a date range.
        Try
            strStore = "maGetOutQuantityFromExportID"
            Dim ar As New ArrayList
            ar.Add(New SqlParamValueEntity("@productID", ProductID))
            ar.Add(New SqlParamValueEntity("@storeID", StoreID))
            ar.Add(New SqlParamValueEntity("@exportID", ExportID))
            Dim dtTable As DataTable = GlobalDataAccess.GetActionByAr(strStore, ar).Tables(0)
            If dtTable.Rows.Count > 0 Then
                Return dtTable.Rows(0)(0)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Import-side twin of GetOutQuantityExportID. An empty result gives 0, and any failure is
    ''' rethrown.
    ''' </summary>
    Public Shared Function GetInQuantityImportID(ByVal ProductID As String, ByVal StoreID As String, ByVal ImportID As String) As Double
        Try
            strStore = "maGetInQuantityFromImportID"
            Dim ar As New ArrayList
            ar.Add(New SqlParamValueEntity("@productID", ProductID))
            ar.Add(New SqlParamValueEntity("@storeID", StoreID))
            ar.Add(New SqlParamValueEntity("@importID", ImportID))
            Dim dtTable As DataTable = GlobalDataAccess.GetActionByAr(strStore, ar).Tables(0)
            If dtTable.Rows.Count > 0 Then
                Return dtTable.Rows(0)(0)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    '<summary>
    '     Lay so luong xuat/trả lại do do trong VT/ tren phieu luan chuyen noi bo'' tu chung tu xac dinh
    '</summary>
    Public Shared Function GetQuantityByInnerImExportID(ByVal ProductID As String, ByVal StoreID As String, ByVal innerImExportID As String) As Double
        ' Keyed by product, store and innerImExportID. A DBNull first cell is not mapped to 0; it
        ' fails the conversion to Double and is rethrown.
        Try
            strStore = "maGetQuantityByInnerImExportID"
            Dim ar As New ArrayList
            ar.Add(New SqlParamValueEntity("@productID", ProductID))
            ar.Add(New SqlParamValueEntity("@storeID", StoreID))
            ar.Add(New SqlParamValueEntity("@innerImExportID", innerImExportID))


            Dim dtTable As DataTable = GlobalDataAccess.GetActionByAr(strStore, ar).Tables(0)
            If dtTable.Rows.Count > 0 Then
                Return dtTable.Rows(0)(0)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '<summary>
    '     Lay so luong xuat/tra lai do va nhap, xuat/tra lai / trong mong hac xuat/trả lại do dieu chuyen noi bo'' tu chung tu xac dinh
    '</summary>
    Public Shared Function GetQuantityByOffBalanceItemID(ByVal ProductID As String, ByVal StoreID As String, ByVal offBalanceItemID As String) As Double
        ' Same lookup pattern with offBalanceItemID as the third key. It returns 0 for no rows and
        ' rethrows any error.
        Try
            strStore = "maGetQuantityByOffBalanceItemID"
            Dim ar As New ArrayList
            ar.Add(New SqlParamValueEntity("@productID", ProductID))
            ar.Add(New SqlParamValueEntity("@storeID", StoreID))
            ar.Add(New SqlParamValueEntity("@offBalanceItemID", offBalanceItemID))

            Dim dtTable As DataTable = GlobalDataAccess.GetActionByAr(strStore, ar).Tables(0)
            If dtTable.Rows.Count > 0 Then
                Return dtTable.Rows(0)(0)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '<summary>
    ' lay so luong hang xuat/ban do dieu chuyen
    ' -''-----
    '</summary>
    Public Shared Function GetQuantityByStockTransferID(ByVal ProductID As String, ByVal StoreID As String, ByVal stockTransferID As String) As Double
        ' Same lookup pattern keyed by stockTransferID, calling maGetQuantityByStockTransferID.
        Try
            strStore = "maGetQuantityByStockTransferID"
            Dim ar As New ArrayList
            ar.Add(New SqlParamValueEntity("@productID", ProductID))
            ar.Add(New SqlParamValueEntity("@storeID", StoreID))
            ar.Add(New SqlParamValueEntity("@stockTransferID", stockTransferID))

            Dim dtTable As DataTable = GlobalDataAccess.GetActionByAr(strStore, ar).Tables(0)
            If dtTable.Rows.Count > 0 Then
                Return dtTable.Rows(0)(0)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    '<summary>
    '    lay so luong hang ban bi tra lai
    '-----------------
    '</summary>
    Public Shared Function GetQuantityBySaleReturnID(ByVal ProductID As String, ByVal StoreID As String, ByVal saleReturnID As String) As Double
        ' Same lookup pattern keyed by saleReturnID. An empty table gives 0, and a missing DataSet
        ' throws and is rethrown.
        Try
            strStore = "maGetQuantityBySaleReturnID"
            Dim ar As New ArrayList
            ar.Add(New SqlParamValueEntity("@productID", ProductID))
            ar.Add(New SqlParamValueEntity("@storeID", StoreID))
            ar.Add(New SqlParamValueEntity("@saleReturnID", saleReturnID))

            Dim dtTable As DataTable = GlobalDataAccess.GetActionByAr(strStore, ar).Tables(0)
            If dtTable.Rows.Count > 0 Then
                Return dtTable.Rows(0)(0)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#Region "Lay don gia nhap binh quan nhieu theo thoi diem"
    ''' <summary>
    ''' Returns the average price of a product in a store as of toDate. The function takes store
    ''' before product, while the entities are added product first.
    ''' </summary>
    Public Shared Function getAvgPriceByTime(ByVal storeID As String, ByVal productID As String, ByVal toDate As Date) As Double
        Try
            strStore = "maspGetAvgPriceByTime"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@productID", productID))
            ar.Add(New SqlParamValueEntity("@storeID", storeID))
            ar.Add(New SqlParamValueEntity("@toDate", toDate))
            Dim dtProduct As DataTable = GlobalDataAccess.GetActionByAr(strStore, ar).Tables(0)
            If dtProduct.Rows.Count > 0 Then
                Return dtProduct.Rows(0)(0)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region
#Region "Lay don gia nhap binh quan nhieu theo thang"
    Public Shared Function getAvgPriceByMonth(ByVal storeID As String, ByVal productID As String, ByVal month As Integer, ByVal year As Integer) As Double
        Try
            strStore = "maGetAvgPriceByMonth"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@productID", productID))
            ar.Add(New SqlParamValueEntity("@storeID", storeID))
            ar.Add(New SqlParamValueEntity("@month", month))
            ar.Add(New SqlParamValueEntity("@year", year))
            Dim dtProduct As DataTable = GlobalDataAccess.GetActionByAr(strStore, ar).Tables(0)
            If dtProduct.Rows.Count > 0 Then
                Return dtProduct.Rows(0)(0)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "-------- Lay so luong ban da nhap lai theo so chung tu xuat --------"
    ''' <summary>
    ''' Totals the returned quantity for one product against one export document. Unlike the
    ''' per-store lookups above, it takes no store parameter.
    ''' </summary>
    Public Shared Function GetSumQuantitySaleReturn(ByVal ProductID As String, ByVal ExportID As String) As Double
        Try
            strStore = "maGetSumQuantitySaleReturn"
            Dim ar As New ArrayList
            ar.Add(New SqlParamValueEntity("@productID", ProductID))
            ar.Add(New SqlParamValueEntity("@exportID", ExportID))

            Dim dtTable As DataTable = GlobalDataAccess.GetActionByAr(strStore, ar).Tables(0)
            If dtTable.Rows.Count > 0 Then
                Return dtTable.Rows(0)(0)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    '----------------------------------------------------------------------------
    '<summary>
    '    Lay so luong hang tra lai nha cung cap theo chung tu nhap 
    ' ---------------------------------
    '</summary>
    Public Shared Function GetSumQuantityExportReturn(ByVal ProductID As String, ByVal importID As String) As Double
        ' Import-side counterpart of GetSumQuantitySaleReturn, keyed by product and import ID
        ' only. It returns 0 when there are no rows.
        Try
            strStore = "maGetSumQuantityExportReturn"
            Dim ar As New ArrayList
            ar.Add(New SqlParamValueEntity("@productID", ProductID))
            ar.Add(New SqlParamValueEntity("@importID", importID))

            Dim dtTable As DataTable = GlobalDataAccess.GetActionByAr(strStore, ar).Tables(0)
            If dtTable.Rows.Count > 0 Then
                Return dtTable.Rows(0)(0)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Takes the same product and import ID pair as GetSumQuantityExportReturn but calls
    ''' maGetSumquantityConsignment.
    ''' </summary>
    Public Shared Function getSumQuantityExportConsignment(ByVal ProductID As String, ByVal importID As String) As Double
        Try
            strStore = "maGetSumquantityConsignment"
            Dim ar As New ArrayList
            ar.Add(New SqlParamValueEntity("@productID", ProductID))
            ar.Add(New SqlParamValueEntity("@importID", importID))

            Dim dtTable As DataTable = GlobalDataAccess.GetActionByAr(strStore, ar).Tables(0)
            If dtTable.Rows.Count > 0 Then
                Return dtTable.Rows(0)(0)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region
#Region "Dung cho Ket chuyen so du - muc nay dung de kiem tra xem TK kt chuyen so du con bao nhieu du"
    ' Kiểm tra bút toán nhập có tài khoản, đ01, đ02 nào tồn tại không 
    Public Shared Function isValidEntry(ByVal accountID As String, ByVal detail1ID As String, ByVal detail2ID As String) As Boolean
        ' Returns True as soon as the first table has at least one row. The row contents are never
        ' read, so any row counts as valid. A Nothing DataSet throws at .Tables and is rethrown.
        Try
            strStore = "maspIsValidEntry"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@accountID", accountID))
            ar.Add(New SqlParamValueEntity("@detail1ID", detail1ID))
            ar.Add(New SqlParamValueEntity("@detail2ID", detail2ID))

            Dim dtValidEntry As DataTable = GlobalDataAccess.GetActionByAr(strStore, ar).Tables(0)
            If dtValidEntry.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Calls maspCleanComData with Nothing in place of a parameter list. It returns 1 only after
    ''' the call returns; failures are rethrown, so the caller never receives any other value.
    ''' </summary>
    Public Shared Function CleanData() As Integer
        Try
            strStore = "maspCleanComData"
            GlobalDataAccess.GetActionByAr(strStore, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
        Return 1
    End Function
#End Region

    ''' <summary>
    ''' Returns the first table, or a new empty DataTable when the data layer returns Nothing, so
    ''' callers can loop over the rows without a Nothing check. A DataSet with no tables still
    ''' throws at Tables(0), and the error is rethrown.
    ''' </summary>
    Public Shared Function ListStoreHasDataByTime(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            strStore = "maspGetListStoreHasDataByTime"
            Dim ar As New ArrayList
            ar.Add(New SqlParamValueEntity("@fromDate", fromDate))
            ar.Add(New SqlParamValueEntity("@toDate", toDate))
            Dim dsList As DataSet = GlobalDataAccess.GetActionByAr(strStore, ar)
            If Not dsList Is Nothing Then
                Return dsList.Tables(0)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return New DataTable
    End Function
    ''' <summary>
    ''' Uses the same empty-table fallback as ListStoreHasDataByTime, narrowed to one store over the
    ''' date range.
    ''' </summary>
    Public Shared Function ListProductHasDataByStoreID_Time(ByVal storeID As String, ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            strStore = "maspGetListProductHasDataByStoreID_Time"
            Dim ar As New ArrayList
            ar.Add(New SqlParamValueEntity("@storeID", storeID))
            ar.Add(New SqlParamValueEntity("@fromDate", fromDate))
            ar.Add(New SqlParamValueEntity("@toDate", toDate))
            Dim dsList As DataSet = GlobalDataAccess.GetActionByAr(strStore, ar)
            If Not dsList Is Nothing Then
                Return dsList.Tables(0)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return New DataTable
    End Function


#Region "Resetlaiprimecostandquantity-AutoparttheoloaiHH"
    ''' <summary>
    ''' Returns the first table for a month and year, or an empty DataTable when the DataSet is
    ''' Nothing. Errors propagate to the caller.
    ''' </summary>
    Public Shared Function getCloseEntries(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            strStore = "maspGetCloseEntries"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@month", month))
            ar.Add(New SqlParamValueEntity("@year", year))
            Dim ds As DataSet = GlobalDataAccess.GetActionByAr(strStore, ar)
            If Not ds Is Nothing Then
                Return ds.Tables(0)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return New DataTable
    End Function
    ''' <summary>
    ''' Runs the balance update for a month and year and ignores any result. It returns 1 when the
    ''' call completes; otherwise the exception propagates.
    ''' </summary>
    Public Shared Function UpdateCloseBalance(ByVal month As Integer, ByVal year As Integer) As Integer
        Try
            strStore = "maspUpdateCloseBalance"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@month", month))
            ar.Add(New SqlParamValueEntity("@year", year))
            GlobalDataAccess.GetActionByAr(strStore, ar)
        Catch ex As Exception
            Throw ex
        End Try
        Return 1
    End Function
    ''' <summary>
    ''' Takes only a year. Like the other update calls, it returns 1 or throws.
    ''' </summary>
    Public Shared Function UpdateBalanceToNextYear(ByVal year As Integer) As Integer
        Try
            strStore = "maspUpdateBalanceToNextYear"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@year", year))
            GlobalDataAccess.GetActionByAr(strStore, ar)
        Catch ex As Exception
            Throw ex
        End Try
        Return 1
    End Function
    ''' <summary>
    ''' Month-and-year update. The return value is always 1 on success, and any error is rethrown
    ''' instead of mapped to 0.
    ''' </summary>
    Public Shared Function UpdateAvgPriceByMonth(ByVal month As Integer, ByVal year As Integer) As Integer
        Try
            strStore = "maspUpdateAvgPriceByMonth"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@month", month))
            ar.Add(New SqlParamValueEntity("@year", year))
            GlobalDataAccess.GetActionByAr(strStore, ar)
        Catch ex As Exception
            Throw ex
        End Try
        Return 1
    End Function
    ''' <summary>
    ''' Calls maspCleanAllData with no parameters. Return 1 sits inside the Try, so the outcome
    ''' matches CleanData: 1 on success, or an exception.
    ''' </summary>
    Public Shared Function DeleteAllData() As Integer
        Try
            strStore = "maspCleanAllData"
            GlobalDataAccess.GetActionByAr(strStore, Nothing)
            Return 1
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns the product list for a month and year, or an empty DataTable when the data layer
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function GetProductListToAdjustInventory(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            strStore = "maspGetProductListToAdjustInventory"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@month", month))
            ar.Add(New SqlParamValueEntity("@year", year))
            Dim ds As DataSet = GlobalDataAccess.GetActionByAr(strStore, ar)
            If Not ds Is Nothing Then
                Return ds.Tables(0)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return New DataTable
    End Function

    ''' <summary>
    ''' Runs maspUpdatePrimeCost for a month and year, ignores any result, and returns 1. Failures
    ''' propagate.
    ''' </summary>
    Public Shared Function UpdatePrimeCost(ByVal month As Integer, ByVal year As Integer) As Integer
        Try
            strStore = "maspUpdatePrimeCost"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@month", month))
            ar.Add(New SqlParamValueEntity("@year", year))
            GlobalDataAccess.GetActionByAr(strStore, ar)
        Catch ex As Exception
            Throw ex
        End Try
        Return 1
    End Function
#End Region

    ''' <summary>
    ''' Reads one row from maspGetTyGia for an account, two detail IDs, a currency and a date range,
    ''' and derives the rate from that row's balances. A Nothing DataSet is not checked and throws
    ''' at ds.Tables; a DBNull balance fails inside CDbl. Both cases are rethrown.
    ''' </summary>
    Public Shared Function GetAvgExchangeRate(ByVal accountID As String, ByVal detail1ID As String, ByVal detail2ID As String, ByVal currencyID As String, ByVal fromDate As Date, ByVal toDate As Date) As Double
        Try
            strStore = "maspGetTyGia"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@accountID", accountID))
            ar.Add(New SqlParamValueEntity("@detail1ID", detail1ID))
            ar.Add(New SqlParamValueEntity("@detail2ID", detail2ID))
            ar.Add(New SqlParamValueEntity("@currencyID", currencyID))
            ar.Add(New SqlParamValueEntity("@fromDate", fromDate))
            ar.Add(New SqlParamValueEntity("@toDate", toDate))
            Dim ds As DataSet = GlobalDataAccess.GetActionByAr(strStore, ar)
            ' Both guards return 0, so a missing table or row reads the same as a row where both
            ' currency balances are zero.
            If ds.Tables.Count = 0 Then Return 0
            If ds.Tables(0).Rows.Count = 0 Then Return 0
            Dim r As DataRow = ds.Tables(0).Rows(0)
            Dim exchangeRate As Double
            exchangeRate = 0
            ' The rate is the converted balance over the balance in the currency, on the debit side
            ' or else on the credit side. For example, 2,300,000 in maXoaSoDuSau_DuNoQuyVeVND over
            ' 100 in maXoaSoDuSau_DuNoNguyenTe gives 23,000. Each divisor is tested for zero first
            ' because Double division by zero gives Infinity or NaN rather than an exception. When
            ' both divisors are zero the rate stays 0. When both are nonzero, the first branch wins.
            If CDbl(r("maXoaSoDuSau_DuNoNguyenTe")) <> 0 Then
                exchangeRate = CDbl(r("maXoaSoDuSau_DuNoQuyVeVND")) / CDbl(r("maXoaSoDuSau_DuNoNguyenTe"))
            ElseIf CDbl(r("maXoaSoDuSau_DuCoNguyenTe")) <> 0 Then
                exchangeRate = CDbl(r("maXoaSoDuSau_DuCoQuyVeVND")) / CDbl(r("maXoaSoDuSau_DuCoNguyenTe"))
            End If
            Return exchangeRate
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns the first table, or a new empty one when the DataSet has no tables. A Nothing
    ''' DataSet is not checked and throws, and the error is rethrown.
    ''' </summary>
    Public Shared Function GetTableBalanceObject(ByVal currencyID As String, ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            strStore = "maspGetTableBalanceObject"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@currencyID", currencyID))

            ar.Add(New SqlParamValueEntity("@fromDate", fromDate))
            ar.Add(New SqlParamValueEntity("@toDate", toDate))
            Dim ds As DataSet = GlobalDataAccess.GetActionByAr(strStore, ar)
            If ds.Tables.Count = 0 Then Return New DataTable
            Return ds.Tables(0)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the first table for a month and year, or an empty DataTable when there are no
    ''' tables. Any error is rethrown.
    ''' </summary>
    Public Shared Function GetTableAutoGenerateDepEntries(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            strStore = "maGetTableAutoGenerateDepEntries"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@month", month))
            ar.Add(New SqlParamValueEntity("@year", year))
            Dim ds As DataSet = GlobalDataAccess.GetActionByAr(strStore, ar)
            If ds.Tables.Count = 0 Then Return New DataTable
            Return ds.Tables(0)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same month-and-year table lookup as GetTableAutoGenerateDepEntries, against
    ''' maGetTableAutoGenerateDE_Entries.
    ''' </summary>
    Public Shared Function GetTableAutoGenerateDE_Entries(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            strStore = "maGetTableAutoGenerateDE_Entries"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@month", month))
            ar.Add(New SqlParamValueEntity("@year", year))
            Dim ds As DataSet = GlobalDataAccess.GetActionByAr(strStore, ar)
            If ds.Tables.Count = 0 Then Return New DataTable
            Return ds.Tables(0)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Calls maspUpdateDE_Balance and returns the first table it produces, or an empty DataTable
    ''' when it produces none.
    ''' </summary>
    Public Shared Function ResetAppDE_Balance(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            strStore = "maspUpdateDE_Balance"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@month", month))
            ar.Add(New SqlParamValueEntity("@year", year))
            Dim ds As DataSet = GlobalDataAccess.GetActionByAr(strStore, ar)
            If ds.Tables.Count = 0 Then Return New DataTable
            Return ds.Tables(0)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Month-and-year table lookup with the same empty-table fallback and rethrow behavior.
    ''' </summary>
    Public Shared Function GetTableAutoGenerateTool_Entries(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            strStore = "maspGetTableAutoGenerateTool_Entries"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@month", month))
            ar.Add(New SqlParamValueEntity("@year", year))
            Dim ds As DataSet = GlobalDataAccess.GetActionByAr(strStore, ar)
            If ds.Tables.Count = 0 Then Return New DataTable
            Return ds.Tables(0)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Calls maspUpdateTool_Balance and returns its first table, or an empty one when no table
    ''' comes back.
    ''' </summary>
    Public Shared Function ResetAppTool_Balance(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            strStore = "maspUpdateTool_Balance"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@month", month))
            ar.Add(New SqlParamValueEntity("@year", year))
            Dim ds As DataSet = GlobalDataAccess.GetActionByAr(strStore, ar)
            If ds.Tables.Count = 0 Then Return New DataTable
            Return ds.Tables(0)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the first cell converts to the integer 1; a Nothing DataSet gives
    ''' False. CInt rounds, so 1.4 also gives True, while 0 or 2 give False. An empty table throws
    ''' at Rows(0) and is rethrown.
    ''' </summary>
    Public Shared Function IsExistOpenBalance(ByVal accountID As String, ByVal detail1ID As String) As Boolean
        Try
            strStore = "maspIsExistOpenBalance"
            Dim ar As ArrayList = New ArrayList
            ar.Add(New SqlParamValueEntity("@accountID", accountID))
            ar.Add(New SqlParamValueEntity("@detail1ID", detail1ID))
            Dim ds As DataSet = GlobalDataAccess.GetActionByAr(strStore, ar)
            If Not ds Is Nothing Then
                If CInt(ds.Tables(0).Rows(0)(0)) = 1 Then Return True
                Return False
            End If
            Return False
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#Region "Sao luu du lieu"
    Public Shared Function BackupDataBase(ByVal cUser As String) As Integer
        Try
            strStore = "maspBackupDatabase"
            Dim ar As New ArrayList
            ar.Add(New SqlParamValueEntity("@Username", cUser))
            GlobalDataAccess.GetActionByAr(strStore, ar)
        Catch ex As Exception
            Throw ex
        End Try
        Return 1
    End Function
#End Region

End Class
