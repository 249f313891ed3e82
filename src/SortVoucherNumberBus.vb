' Forwards a month and year to a named stored procedure through
' SortVoucherNumberDataAccess.GetActionByAr, with one shared method per voucher kind. Each method
' writes its procedure name into ProcName and builds an ArrayList holding @Month and @Year as
' SqlParamValueEntity items. It then hands the name and the list to the data-access call. Nothing
' is returned and no result is read, so a caller picks the voucher kind only by picking the
' method. Any exception from the data layer is caught and thrown again, so failures still reach
' the caller.
Imports System.Data.SqlClient
Imports EntityTier
Imports DataAccessTier


Public Class SortVoucherNumberBus

    ''' <summary>
    ''' Marked ThreadStatic so each thread keeps its own copy; every method assigns it before
    ''' reading it, so the initial empty value is never what gets passed on.
    ''' </summary>
    <ThreadStatic()> Private Shared ProcName As String = String.Empty

    ''' <summary>
    ''' Sends the receipt procedure name with two integer parameters; month 3 and year 2024 pass
    ''' through as exactly 3 and 2024, with no range check here.
    ''' </summary>
    Public Shared Sub SortReceipt(ByVal month As Integer, ByVal year As Integer)
        Try
            ProcName = "VoucherNumber_Receipt"
            Dim ListValue As New ArrayList
            ' Parameter names travel as plain strings, so they must match the names the procedure
            ' declares; the same pair is repeated in every method below.
            ListValue.Add(New SqlParamValueEntity("@Month", month))
            ListValue.Add(New SqlParamValueEntity("@Year", year))
            SortVoucherNumberDataAccess.GetActionByAr(ProcName, ListValue)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as SortReceipt; only the procedure name differs, here the expense one.
    ''' </summary>
    Public Shared Sub SortExpense(ByVal month As Integer, ByVal year As Integer)
        Try
            ProcName = "VoucherNumber_Expense"
            Dim ListValue As New ArrayList
            ListValue.Add(New SqlParamValueEntity("@Month", month))
            ListValue.Add(New SqlParamValueEntity("@Year", year))
            SortVoucherNumberDataAccess.GetActionByAr(ProcName, ListValue)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' Bank vouchers follow the identical pattern, with VoucherNumber_Bank as the target.
    ''' </summary>
    Public Shared Sub SortBank(ByVal month As Integer, ByVal year As Integer)
        Try
            ProcName = "VoucherNumber_Bank"
            Dim ListValue As New ArrayList
            ListValue.Add(New SqlParamValueEntity("@Month", month))
            ListValue.Add(New SqlParamValueEntity("@Year", year))
            SortVoucherNumberDataAccess.GetActionByAr(ProcName, ListValue)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' Debit notes use the same month and year pair; nothing here checks that the month lies
    ''' between 1 and 12.
    ''' </summary>
    Public Shared Sub SortDebitNote(ByVal month As Integer, ByVal year As Integer)
        Try
            ProcName = "VoucherNumber_DebitNote"
            Dim ListValue As New ArrayList
            ListValue.Add(New SqlParamValueEntity("@Month", month))
            ListValue.Add(New SqlParamValueEntity("@Year", year))
            SortVoucherNumberDataAccess.GetActionByAr(ProcName, ListValue)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' Credit-note counterpart of SortDebitNote, with the same parameters.
    ''' </summary>
    Public Shared Sub SortCreditNote(ByVal month As Integer, ByVal year As Integer)
        Try
            ProcName = "VoucherNumber_CreditNote"
            Dim ListValue As New ArrayList
            ListValue.Add(New SqlParamValueEntity("@Month", month))
            ListValue.Add(New SqlParamValueEntity("@Year", year))
            SortVoucherNumberDataAccess.GetActionByAr(ProcName, ListValue)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' Import vouchers go to VoucherNumber_Import with no extra arguments.
    ''' </summary>
    Public Shared Sub SortImport(ByVal month As Integer, ByVal year As Integer)
        Try
            ProcName = "VoucherNumber_Import"
            Dim ListValue As New ArrayList
            ListValue.Add(New SqlParamValueEntity("@Month", month))
            ListValue.Add(New SqlParamValueEntity("@Year", year))
            SortVoucherNumberDataAccess.GetActionByAr(ProcName, ListValue)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' Export counterpart of SortImport.
    ''' </summary>
    Public Shared Sub SortExport(ByVal month As Integer, ByVal year As Integer)
        Try
            ProcName = "VoucherNumber_Export"
            Dim ListValue As New ArrayList
            ListValue.Add(New SqlParamValueEntity("@Month", month))
            ListValue.Add(New SqlParamValueEntity("@Year", year))
            SortVoucherNumberDataAccess.GetActionByAr(ProcName, ListValue)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses its own procedure name, separate from both SortImport and SortExport.
    ''' </summary>
    Public Shared Sub SortInnerImExport(ByVal month As Integer, ByVal year As Integer)
        Try
            ProcName = "VoucherNumber_InnerImExport"
            Dim ListValue As New ArrayList
            ListValue.Add(New SqlParamValueEntity("@Month", month))
            ListValue.Add(New SqlParamValueEntity("@Year", year))
            SortVoucherNumberDataAccess.GetActionByAr(ProcName, ListValue)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sale returns follow the same two-parameter call.
    ''' </summary>
    Public Shared Sub SortSaleReturn(ByVal month As Integer, ByVal year As Integer)
        Try
            ProcName = "VoucherNumber_SaleReturn"
            Dim ListValue As New ArrayList
            ListValue.Add(New SqlParamValueEntity("@Month", month))
            ListValue.Add(New SqlParamValueEntity("@Year", year))
            SortVoucherNumberDataAccess.GetActionByAr(ProcName, ListValue)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub


    ''' <summary>
    ''' The stock transfer numbers read by StockTransferBus.GetNewNumberStockTransfer belong to this
    ''' voucher kind, and this method targets its procedure with the same month and year.
    ''' </summary>
    Public Shared Sub SortStockTransfer(ByVal month As Integer, ByVal year As Integer)
        Try
            ProcName = "VoucherNumber_StockTransfer"
            Dim ListValue As New ArrayList
            ListValue.Add(New SqlParamValueEntity("@Month", month))
            ListValue.Add(New SqlParamValueEntity("@Year", year))
            SortVoucherNumberDataAccess.GetActionByAr(ProcName, ListValue)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same shape again, targeting VoucherNumber_OffBalanceItem.
    ''' </summary>
    Public Shared Sub SortOffBalanceItem(ByVal month As Integer, ByVal year As Integer)
        Try
            ProcName = "VoucherNumber_OffBalanceItem"
            Dim ListValue As New ArrayList
            ListValue.Add(New SqlParamValueEntity("@Month", month))
            ListValue.Add(New SqlParamValueEntity("@Year", year))
            SortVoucherNumberDataAccess.GetActionByAr(ProcName, ListValue)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' Vouchers with no dedicated method go through this one; SortVoucherNumberOtherTransBus
    ''' instead adds a transaction type ID.
    ''' </summary>
    Public Shared Sub SortOthers(ByVal month As Integer, ByVal year As Integer)
        Try
            ProcName = "VoucherNumber_Others"
            Dim ListValue As New ArrayList
            ListValue.Add(New SqlParamValueEntity("@Month", month))
            ListValue.Add(New SqlParamValueEntity("@Year", year))
            SortVoucherNumberDataAccess.GetActionByAr(ProcName, ListValue)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

End Class
