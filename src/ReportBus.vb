Imports EntityTier
Imports DataAccessTier.ReportDataAccess
Public Class ReportBus
#Region " Private "
    <ThreadStatic()> Private Shared actionOnRecord As String = String.Empty
#End Region

#Region " Public "
    ''' <summary>
    ''' Header data for report layouts. Both optional dates default to #12:00:00 AM#, which is
    ''' Date's default value: midnight, 1 January of year 1. When the caller omits them, that value
    ''' is still sent; nothing here turns it into a missing parameter.
    ''' </summary>
    Public Shared Function TableRpt_CompanyInfo(ByVal ngay_in As Date, Optional ByVal tu_ngay As Date = #12:00:00 AM#, Optional ByVal den_ngay As Date = #12:00:00 AM#) As DataTable
        ' Three entries go out, in this order: the print date, the start of the range and the end
        ' of the range. Nothing compares tu_ngay with den_ngay, so a start later than the end
        ' reaches the query unchanged.
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' The print date is sent as @today, a name that no other method in this class uses.
            ' Any time of day it carries is sent with it; nothing here clears it.
            listPara.Add(New SqlParamValueEntity("@today", ngay_in))
            ' These two are spelled @fromDateHome and @toDateHome, lower case after the @. Every
            ' other method in this class uses @FromDateHome and @ToDateHome.
            listPara.Add(New SqlParamValueEntity("@fromDateHome", tu_ngay))
            listPara.Add(New SqlParamValueEntity("@toDateHome", den_ngay))
            ' GetTableForReport receives the query name and the finished list. Its return value
            ' becomes this method's result, and anything it throws leaves through the Catch below.
            table = GetTableForReport("SELECT_Report_CompanyInfo", listPara)
            Return table
        Catch ex As Exception
            ' Rethrows the caught exception to the caller. With Throw ex the stack trace restarts
            ' at this line, and the same holds for every Catch in this class.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' A single voucher by ID. The ID is passed as given.
    ''' </summary>
    Public Shared Function TableRpt_OtherTrans(ByVal OtherTransID As String) As DataTable
        ' The list holds one entry. An empty or Nothing ID is not screened here and goes to
        ' SqlParamValueEntity exactly as passed.
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@OtherTransID", OtherTransID))
            ' SELECT_Report_OtherTrans is named only in this method. The receipt and expense
            ' reports send the same @OtherTransID name to their own queries.
            table = GetTableForReport("SELECT_Report_OtherTrans", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function TableRpt_Receipt(ByVal OtherTransID As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@OtherTransID", OtherTransID))
            table = GetTableForReport("SELECT_Report_Receipt", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Receipt built from an export voucher, on the same query as TableRpt_Receipt. The shared
    ''' field is set first and then read back into the list. After this call it holds
    ''' "SelectForReport_ReceiptFromExport" on this thread until another method assigns it.
    ''' </summary>
    Public Shared Function TableRpt_ReceiptFromExport(ByVal ExportID As String) As DataTable
        Try
            actionOnRecord = "SelectForReport_ReceiptFromExport"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' The action code goes in ahead of the key. The finished list has two entries,
            ' @ActionOnRecord and then @ExportID.
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@ExportID", ExportID))
            ' The query name is the same string TableRpt_Receipt passes; only the list contents
            ' differ between the two calls.
            table = GetTableForReport("SELECT_Report_Receipt", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sends no action code, unlike TableRpt_ExpenseFromImport on the same query.
    ''' </summary>
    Public Shared Function TableRpt_Expense(ByVal OtherTransID As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@OtherTransID", OtherTransID))
            ' A one-entry list keyed by @OtherTransID. TableRpt_ExpenseFromImport reaches the same
            ' query with an action code and @ImportID instead.
            table = GetTableForReport("SELECT_Report_Expense", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_ExpenseFromImport(ByVal ImportID As String) As DataTable
        Try
            actionOnRecord = "SELECT_Report_ExpenseFromImport"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            ' The list ends with two entries: the code, then @ImportID. TableRpt_Import sends the
            ' same @ImportID name to its own query.
            listPara.Add(New SqlParamValueEntity("@ImportID", ImportID))
            table = GetTableForReport("SELECT_Report_Expense", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' A single import voucher by ID.
    ''' </summary>
    Public Shared Function TableRpt_Import(ByVal importID As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' A single @ImportID entry, with no action code and no date, so the voucher is found
            ' by this key alone.
            listPara.Add(New SqlParamValueEntity("@ImportID", importID))
            table = GetTableForReport("SELECT_Report_Import", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' A single export voucher by ID, with no action code. TableRpt_ExportCost uses the same query.
    ''' </summary>
    Public Shared Function TableRpt_Export(ByVal exportID As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' One entry, @ExportID. TableRpt_ExportCost reaches this same query with an
            ' @ActionOnRecord entry placed ahead of the same key.
            listPara.Add(New SqlParamValueEntity("@ExportID", exportID))
            table = GetTableForReport("SELECT_Report_Export", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_ExportCost(ByVal exportID As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' This local hides the shared actionOnRecord for the rest of the method, so this call
            ' leaves the shared field unchanged.
            Dim actionOnRecord As String
            actionOnRecord = "SELECT_Report_ExportCost"
            ' The code is added first and the key second, giving two entries.
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@ExportID", exportID))
            table = GetTableForReport("SELECT_Report_Export", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' A single sale return by ID.
    ''' </summary>
    Public Shared Function TableRpt_SaleReturn(ByVal saleReturnID As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' One entry, @SaleReturnID. No code and no date are added.
            listPara.Add(New SqlParamValueEntity("@SaleReturnID", saleReturnID))
            table = GetTableForReport("SELECT_Report_SaleReturn", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' A single internal import/export voucher by ID.
    ''' </summary>
    Public Shared Function TableRpt_InnerImExport(ByVal innerImExportID As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' One entry, @InnerImExportID, sent to the query with the same base name.
            listPara.Add(New SqlParamValueEntity("@InnerImExportID", innerImExportID))
            table = GetTableForReport("SELECT_Report_InnerImExport", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' A single stock transfer by ID.
    ''' </summary>
    Public Shared Function TableRpt_StockTransfer(ByVal stockTransferID As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' One entry, @StockTransferID. The key is neither trimmed nor checked before it is
            ' sent.
            listPara.Add(New SqlParamValueEntity("@StockTransferID", stockTransferID))
            table = GetTableForReport("SELECT_Report_StockTransfer", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function TableRpt_OtherVoucher(ByVal ID As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ID", ID))
            ' No action code is sent, so the query receives the single @ID entry.
            table = GetTableForReport("SELECT_Report_OtherVoucher", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Depreciation at DepDate. The action code is sent empty.
    ''' </summary>
    Public Shared Function TableRpt_FADepreciation(ByVal DepDate As DateTime) As DataTable
        Try
            ' An empty code is still sent as a parameter. This is unlike reports that leave
            ' @ActionOnRecord out of the list.
            actionOnRecord = String.Empty
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            ' DepDate is a DateTime, so any time of day it carries goes with it. Nothing here
            ' truncates it to a date.
            listPara.Add(New SqlParamValueEntity("@DepDate", DepDate))
            ' Two entries reach SELECT_Report_FADepreciation: the empty code and @DepDate.
            table = GetTableForReport("SELECT_Report_FADepreciation", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function TableRpt_FACard_All(ByVal year As Integer) As DataTable
        Try
            actionOnRecord = String.Empty
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@Year", year))
            table = GetTableForReport("SELECT_Report_FACard", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function TableRpt_FACard_Some(ByVal year As Integer, ByVal strFAID As String) As DataTable
        Try
            actionOnRecord = String.Empty
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FAID", strFAID))
            listPara.Add(New SqlParamValueEntity("@Year", year))
            ' The query name is identical to the one in the _All call; the two lists differ by
            ' @FAID alone.
            table = GetTableForReport("SELECT_Report_FACard", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Monthly depreciation. month and year are not range-checked here.
    ''' </summary>
    Public Shared Function TableRpt_FAMonthly(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            ' "@Month" here is an action code, not a parameter name. It is sent alongside the real
            ' @Month and @Year parameters. The quarterly sibling sends "@Quarter" with @Quarter
            ' and @Year. The yearly one sends "@Year" with only @Year, so no month or quarter
            ' number is present in that case.
            actionOnRecord = "@Month"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            ' Worked example: month 3 gives three entries, @ActionOnRecord = "@Month", @Month = 3
            ' and @Year as passed. A month of 0 or 13 would be sent in the same way.
            listPara.Add(New SqlParamValueEntity("@Month", month))
            listPara.Add(New SqlParamValueEntity("@Year", year))
            ' SELECT_Report_FADepreciation1 is a separate name from SELECT_Report_FADepreciation,
            ' which TableRpt_FADepreciation uses; the trailing 1 selects a different query.
            table = GetTableForReport("SELECT_Report_FADepreciation1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Quarterly depreciation on the same query as TableRpt_FAMonthly.
    ''' </summary>
    Public Shared Function TableRpt_FAQuarterly(ByVal quarter As Integer, ByVal year As Integer) As DataTable
        Try
            ' Quarter grain, paired with the @Quarter parameter below. quarter is not
            ' range-checked here.
            actionOnRecord = "@Quarter"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            ' Worked example: quarter 2 gives @ActionOnRecord = "@Quarter", @Quarter = 2 and
            ' @Year, three entries in all.
            listPara.Add(New SqlParamValueEntity("@Quarter", quarter))
            listPara.Add(New SqlParamValueEntity("@Year", year))
            table = GetTableForReport("SELECT_Report_FADepreciation1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Yearly depreciation on the same query.
    ''' </summary>
    Public Shared Function TableRpt_FAYearly(ByVal year As Integer) As DataTable
        Try
            ' Year grain. Only @Year follows, so the query gets no month or quarter.
            actionOnRecord = "@Year"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            ' There are two entries only: the "@Year" code and @Year. The query name is shared
            ' with the month and quarter calls above.
            listPara.Add(New SqlParamValueEntity("@Year", year))
            table = GetTableForReport("SELECT_Report_FADepreciation1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Monthly apportion of depreciation, using the same action-code scheme as TableRpt_FAMonthly.
    ''' </summary>
    Public Shared Function TableRpt_GeneralOfDEApportion_FADepreciation(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            ' An action code naming the month grain, sent next to the @Month parameter.
            actionOnRecord = "@Month"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            ' Worked example: month 6 sends @ActionOnRecord = "@Month", @Month = 6 and @Year,
            ' three entries. No range check comes before it.
            listPara.Add(New SqlParamValueEntity("@Month", month))
            listPara.Add(New SqlParamValueEntity("@Year", year))
            ' The quarter and year variants below send "@Quarter" and "@Year" as their codes to
            ' this same query.
            table = GetTableForReport("SELECT_Report_GeneralOfDEApportion_FADepreciation", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Quarter variant of the same query.
    ''' </summary>
    Public Shared Function TableRpt_GeneralOfDEApportion_FADepreciation_Quarter(ByVal quarter As Integer, ByVal year As Integer) As DataTable
        Try
            ' An action code, paired with the @Quarter parameter below.
            actionOnRecord = "@Quarter"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            ' Three entries: the code, @Quarter and @Year. quarter is sent without a range check.
            listPara.Add(New SqlParamValueEntity("@Quarter", quarter))
            listPara.Add(New SqlParamValueEntity("@Year", year))
            table = GetTableForReport("SELECT_Report_GeneralOfDEApportion_FADepreciation", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Shared Function TableRpt_GeneralOfDEApportion_FADepreciation_Year(ByVal year As Integer) As DataTable
        Try
            actionOnRecord = "@Year"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@Year", year))
            table = GetTableForReport("SELECT_Report_GeneralOfDEApportion_FADepreciation", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Apportion at DepDate with an empty action code.
    ''' </summary>
    Public Shared Function TableRpt_ToolApportion(ByVal DepDate As DateTime) As DataTable
        Try
            actionOnRecord = String.Empty
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            ' The date goes out as @DepDate, the name TableRpt_FADepreciation also uses, but here
            ' it is sent to SELECT_Report_ToolApportion.
            listPara.Add(New SqlParamValueEntity("@DepDate", DepDate))
            table = GetTableForReport("SELECT_Report_ToolApportion", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Apportion at AppDate with an empty action code.
    ''' </summary>
    Public Shared Function TableRpt_DEApportion(ByVal AppDate As DateTime) As DataTable
        Try
            actionOnRecord = String.Empty
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            ' This report names its date @AppDate, not @DepDate as the depreciation and tool
            ' apportion calls do. The query receives whichever name is written here, so the two
            ' are not interchangeable.
            listPara.Add(New SqlParamValueEntity("@AppDate", AppDate))
            table = GetTableForReport("SELECT_Report_DEApportion", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function TableRpt_LongTermDE_Month(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            ' An action code, not the parameter itself.
            actionOnRecord = "@Month"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@Month", month))
            listPara.Add(New SqlParamValueEntity("@Year", year))
            ' The quarter and year variants below send their own codes to this same query name.
            table = GetTableForReport("SELECT_Report_LongTermDE1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Quarter variant of the long-term report.
    ''' </summary>
    Public Shared Function TableRpt_LongTermDE_Quarter(ByVal quarter As Integer, ByVal year As Integer) As DataTable
        Try
            actionOnRecord = "@Quarter"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            ' Worked example: quarter 4 gives @ActionOnRecord = "@Quarter", @Quarter = 4 and
            ' @Year.
            listPara.Add(New SqlParamValueEntity("@Quarter", quarter))
            listPara.Add(New SqlParamValueEntity("@Year", year))
            table = GetTableForReport("SELECT_Report_LongTermDE1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Year variant. No month or quarter is sent.
    ''' </summary>
    Public Shared Function TableRpt_LongTermDE_Year(ByVal year As Integer) As DataTable
        Try
            actionOnRecord = "@Year"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            ' Two entries: the "@Year" code and @Year.
            listPara.Add(New SqlParamValueEntity("@Year", year))
            table = GetTableForReport("SELECT_Report_LongTermDE1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Monthly short-term report, with the same period scheme as the long-term one.
    ''' </summary>
    Public Shared Function TableRpt_ShortTermDE_Month(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            ' An action code naming the month grain.
            actionOnRecord = "@Month"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            ' Worked example: month 12 sends @Month = 12, placed after the "@Month" code and
            ' before @Year.
            listPara.Add(New SqlParamValueEntity("@Month", month))
            listPara.Add(New SqlParamValueEntity("@Year", year))
            ' SELECT_Report_ShortTermDE1 is shared by the three short-term period variants, which
            ' differ only by code and by whether a month or quarter entry is present.
            table = GetTableForReport("SELECT_Report_ShortTermDE1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Quarter variant of the short-term report.
    ''' </summary>
    Public Shared Function TableRpt_ShortTermDE_Quarter(ByVal quarter As Integer, ByVal year As Integer) As DataTable
        Try
            actionOnRecord = "@Quarter"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            ' Three entries: the code, @Quarter and @Year. A quarter of 5 would be sent unchanged.
            listPara.Add(New SqlParamValueEntity("@Quarter", quarter))
            listPara.Add(New SqlParamValueEntity("@Year", year))
            table = GetTableForReport("SELECT_Report_ShortTermDE1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Year variant of the short-term report.
    ''' </summary>
    Public Shared Function TableRpt_ShortTermDE_Year(ByVal year As Integer) As DataTable
        Try
            actionOnRecord = "@Year"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            ' Only @Year follows the code, so this call sends two entries.
            listPara.Add(New SqlParamValueEntity("@Year", year))
            table = GetTableForReport("SELECT_Report_ShortTermDE1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Cash book with the VND action code. CurrencyID is still sent.
    ''' </summary>
    Public Shared Function TableRpt_CashBook_VND(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String) As DataTable
        Try
            ' "CashBook_VND", versus the empty code of TableRpt_CashBook_Currency, is the only
            ' difference between the two calls. Both send the same dates and @CurrencyID.
            actionOnRecord = "CashBook_VND"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' The code goes in first, so the list is the code, @FromDateHome, @ToDateHome and
            ' @CurrencyID, four entries.
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))

            ' The query name is the same as in TableRpt_CashBook_Currency.
            table = GetTableForReport("SELECT_Report_CashBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Cash book with an empty action code and the given currency.
    ''' </summary>
    Public Shared Function TableRpt_CashBook_Currency(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String) As DataTable
        Try
            ' An empty code is what separates this from TableRpt_CashBook_VND. @CurrencyID is sent
            ' in both.
            actionOnRecord = String.Empty

            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' Four entries in the same order as the VND call, with an empty string in the code
            ' slot.
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))

            ' The query name is the same as in the VND call; only the code entry differs.
            table = GetTableForReport("SELECT_Report_CashBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Detail cash book with the VND code. CurrencyID is still sent.
    ''' </summary>
    Public Shared Function TableRpt_CashDetailBook_VND(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String) As DataTable
        Try
            ' Reuses the "CashBook_VND" code on a different query, SELECT_Report_CashDetailBook.
            actionOnRecord = "CashBook_VND"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' The entries are the same four as in TableRpt_CashBook_VND, now sent to the detail
            ' query.
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))

            ' TableRpt_CashDetailBook_Currency uses this same query name.
            table = GetTableForReport("SELECT_Report_CashDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Detail cash book with an empty code.
    ''' </summary>
    Public Shared Function TableRpt_CashDetailBook_Currency(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String) As DataTable
        Try
            ' The empty code separates this from TableRpt_CashDetailBook_VND.
            actionOnRecord = String.Empty

            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' An empty code comes first, followed by the same range and currency entries as the
            ' VND call.
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))

            table = GetTableForReport("SELECT_Report_CashDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' No account filter and no action code.
    ''' </summary>
    Public Shared Function TableRpt_CashInBank_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String) As DataTable
        ' No action code and no account filter: three entries, the range and @CurrencyID.
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))

            ' SELECT_Report_CashInBank is shared with the _Some call, and neither call sends
            ' @ActionOnRecord.
            table = GetTableForReport("SELECT_Report_CashInBank", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function TableRpt_CashInBank_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAccDt1 As String, ByVal CurrencyID As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' The filter sits after the range and before @CurrencyID. Most @strAccDt1 filters in
            ' this class take this position; TableRpt_Detail1Book157_AccDt1 is the one that
            ' appends it last.
            listPara.Add(New SqlParamValueEntity("@strAccDt1", strAccDt1))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))

            table = GetTableForReport("SELECT_Report_CashInBank", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' All accounts. The _Some variant shares this action code.
    ''' </summary>
    Public Shared Function TableRpt_Detail1Book_AccDt1_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            ' This code is shared with the _Some call. TableRpt_SummaryBook_Detail_AccDt1_All,
            ' TableRpt_SummaryBook_Detail_AccDt1_Some and TableRpt_Detail1Book157_AccDt1 also send
            ' it, each to a different query.
            actionOnRecord = "Detail1Book_AccDt1_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            ' Five entries in all: the code, the range, @CurrencyID and @Lang.
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            ' SELECT_Report_GeneralBook_Detail1 is shared by the four Detail1Book calls, which are
            ' separated by their code and by whether a filter is present.
            table = GetTableForReport("SELECT_Report_GeneralBook_Detail1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The filtered counterpart of TableRpt_Detail1Book_AccDt1_All.
    ''' </summary>
    Public Shared Function TableRpt_Detail1Book_AccDt1_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAccDt1 As String, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            ' Same action code as the _All variant. The only difference from that call is the
            ' added @strAccDt1.
            actionOnRecord = "Detail1Book_AccDt1_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Six entries in all, with the filter placed after the range.
            listPara.Add(New SqlParamValueEntity("@strAccDt1", strAccDt1))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            table = GetTableForReport("SELECT_Report_GeneralBook_Detail1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' All Dt1 entries with their own code on the same query as the AccDt1 calls.
    ''' </summary>
    Public Shared Function TableRpt_Detail1Book_Dt1_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            ' TableRpt_Detail1Book_Dt1_Some and both SummaryBook_Detail_Dt1 calls send this same
            ' code string.
            actionOnRecord = "Detail1Book_Dt1_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            ' This list matches the one in TableRpt_Detail1Book_AccDt1_All except for the code
            ' string.
            table = GetTableForReport("SELECT_Report_GeneralBook_Detail1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_Detail1Book_Dt1_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strDt1 As String, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            ' Same action code as TableRpt_Detail1Book_Dt1_All. The added @strDt1 is the only
            ' difference.
            actionOnRecord = "Detail1Book_Dt1_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' TableRpt_SummaryBook_Detail_Dt1_Some and TableRpt_SaleDetailBook_Customer_Some also
            ' send a filter under @strDt1.
            listPara.Add(New SqlParamValueEntity("@strDt1", strDt1))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            table = GetTableForReport("SELECT_Report_GeneralBook_Detail1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Detail2 book for all entries.
    ''' </summary>
    Public Shared Function TableRpt_Detail2Book_AccDt1Dt2_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            ' The Some variant reuses this code and adds only its filter entry.
            actionOnRecord = "Detail2Book_AccDt1Dt2_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            ' SELECT_Report_GeneralBook_Detail2 is shared by the four Detail2Book calls.
            table = GetTableForReport("SELECT_Report_GeneralBook_Detail2", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Filtered counterpart. Note the parameter name sent below.
    ''' </summary>
    Public Shared Function TableRpt_Detail2Book_AccDt1Dt2_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAccDt1Dt2 As String, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            ' Same action code as the _All variant. Only the @strAccDt12 parameter is added.
            actionOnRecord = "Detail2Book_AccDt1Dt2_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' The argument is strAccDt1Dt2, but the parameter name sent is @strAccDt12.
            ' TableRpt_DebtComparing2_Some and TableRpt_LoanDetailBook_Some use the same spelling.
            listPara.Add(New SqlParamValueEntity("@strAccDt12", strAccDt1Dt2))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            ' Six entries in all: the code, the range, @strAccDt12, @CurrencyID and @Lang.
            table = GetTableForReport("SELECT_Report_GeneralBook_Detail2", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Dt2 variant on the same query.
    ''' </summary>
    Public Shared Function TableRpt_Detail2Book_Dt2_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            ' This Dt2 code is separate from the AccDt1Dt2 code, although the same query serves
            ' both.
            actionOnRecord = "Detail2Book_Dt2_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            ' Five entries. The list matches TableRpt_Detail2Book_AccDt1Dt2_All except for the
            ' code string.
            table = GetTableForReport("SELECT_Report_GeneralBook_Detail2", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Dt2 filtered counterpart.
    ''' </summary>
    Public Shared Function TableRpt_Detail2Book_Dt2_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strDt2 As String, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            ' Same action code as TableRpt_Detail2Book_Dt2_All, plus @strDt2.
            actionOnRecord = "Detail2Book_Dt2_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' No other method in this class sends @strDt2.
            listPara.Add(New SqlParamValueEntity("@strDt2", strDt2))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            ' Six entries reach the shared Detail2 query.
            table = GetTableForReport("SELECT_Report_GeneralBook_Detail2", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Summary by account with an empty action code.
    ''' </summary>
    Public Shared Function TableRpt_SummaryBook_Acc_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            ' An empty code is sent, and both Acc summary calls pass the same empty string.
            actionOnRecord = String.Empty

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            ' SELECT_Report_SummaryBook_Detail2_Detail1_Acc is a different name from
            ' SELECT_Report_SummaryBook_Detail2_Detail1, which the AccDt1 and Dt1 summaries below
            ' use.
            table = GetTableForReport("SELECT_Report_SummaryBook_Detail2_Detail1_Acc", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_SummaryBook_Acc_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAcc As String, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            actionOnRecord = String.Empty

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' The filter is added after the range and before the currency.
            listPara.Add(New SqlParamValueEntity("@strAcc", strAcc))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            table = GetTableForReport("SELECT_Report_SummaryBook_Detail2_Detail1_Acc", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' AccDt1 summary for all entries.
    ''' </summary>
    Public Shared Function TableRpt_SummaryBook_Detail_AccDt1_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            ' Reuses the Detail1Book_AccDt1_All code from the Detail1 book for the summary query.
            actionOnRecord = "Detail1Book_AccDt1_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            ' The four AccDt1 and Dt1 summary calls all go to this query and are told apart by
            ' their code and filter.
            table = GetTableForReport("SELECT_Report_SummaryBook_Detail2_Detail1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' AccDt1 summary, filtered.
    ''' </summary>
    Public Shared Function TableRpt_SummaryBook_Detail_AccDt1_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAccDt1 As String, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            ' Same code as the _All summary call. Only @strAccDt1 is added.
            actionOnRecord = "Detail1Book_AccDt1_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Six entries: the Detail1 code, the range, @strAccDt1, the currency and the language.
            listPara.Add(New SqlParamValueEntity("@strAccDt1", strAccDt1))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            table = GetTableForReport("SELECT_Report_SummaryBook_Detail2_Detail1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Dt1 summary for all entries.
    ''' </summary>
    Public Shared Function TableRpt_SummaryBook_Detail_Dt1_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            ' Reuses the Detail1Book_Dt1_All code for the summary query.
            actionOnRecord = "Detail1Book_Dt1_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            ' The AccDt1 summaries use this same query; this code string separates the Dt1 calls
            ' from them.
            table = GetTableForReport("SELECT_Report_SummaryBook_Detail2_Detail1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Dt1 summary, filtered.
    ''' </summary>
    Public Shared Function TableRpt_SummaryBook_Detail_Dt1_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strDt1 As String, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            ' Same code as the _All summary call, plus @strDt1.
            actionOnRecord = "Detail1Book_Dt1_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Six entries, with the filter placed after the range.
            listPara.Add(New SqlParamValueEntity("@strDt1", strDt1))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            table = GetTableForReport("SELECT_Report_SummaryBook_Detail2_Detail1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' No action code and no account filter.
    ''' </summary>
    Public Shared Function TableRpt_CreditDebitSummaryBook_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        ' The list has no code entry; its first entry is the range start.
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            ' The _Some call sends this same query with @strAcc added.
            table = GetTableForReport("SELECT_Report_CreditDebitSummaryBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_CreditDebitSummaryBook_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAcc As String, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strAcc", strAcc))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            table = GetTableForReport("SELECT_Report_CreditDebitSummaryBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' No action code and no account filter.
    ''' </summary>
    Public Shared Function TableRpt_CreditDebitDetailBook_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            ' SELECT_Report_CreditDebitDetailBook is shared with the _Some call, and neither call
            ' sends a code.
            table = GetTableForReport("SELECT_Report_CreditDebitDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_CreditDebitDetailBook_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAcc As String, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strAcc", strAcc))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            table = GetTableForReport("SELECT_Report_CreditDebitDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' All entries, with no action code.
    ''' </summary>
    Public Shared Function TableRpt_DebtComparing_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            ' TableRpt_DebtComparing_Some uses this same query and adds @strAccDt1.
            table = GetTableForReport("SELECT_Report_DebtComparing", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_DebtComparing_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAccDt1 As String, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strAccDt1", strAccDt1))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            table = GetTableForReport("SELECT_Report_DebtComparing", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' All entries on the second debt comparison query.
    ''' </summary>
    Public Shared Function TableRpt_DebtComparing2_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            ' SELECT_Report_DebtComparing2 is a separate name from SELECT_Report_DebtComparing.
            ' The _Some call below adds its filter to this query.
            table = GetTableForReport("SELECT_Report_DebtComparing2", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_DebtComparing2_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAccDt1Dt2 As String, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Sent as @strAccDt12, matching the Detail2 and loan reports.
            listPara.Add(New SqlParamValueEntity("@strAccDt12", strAccDt1Dt2))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))

            table = GetTableForReport("SELECT_Report_DebtComparing2", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function TableRpt_OtherSummaryBook_All(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Two entries reach the query.
            table = GetTableForReport("SELECT_Report_OtherSummaryBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_OtherSummaryBook_All_Currency(ByVal fromDate As Date, ByVal toDate As Date, ByVal currencyID As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", currencyID))
            table = GetTableForReport("SELECT_Report_OtherSummaryBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_OtherSummaryBook_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAcc As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strAcc", strAcc))
            table = GetTableForReport("SELECT_Report_OtherSummaryBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_OtherSummaryBook_Some_Currency(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAcc As String, ByVal currencyID As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strAcc", strAcc))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", currencyID))
            table = GetTableForReport("SELECT_Report_OtherSummaryBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_OverdueDebt_All(ByVal toDate As Date, ByVal currencyID As String) As DataTable
        Try
            ' A local action string is used, so the shared actionOnRecord is left as it was.
            Dim action As String = "OverdueDebt"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", action))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", currencyID))
            ' The _Some call reaches this query with the same code and with @strAcc inserted.
            table = GetTableForReport("SELECT_Report_OverdueDebt", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_OverdueDebt_Some(ByVal toDate As Date, ByVal strAcc As String, ByVal currencyID As String) As DataTable
        Try
            Dim action As String = "OverdueDebt"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", action))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strAcc", strAcc))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", currencyID))
            table = GetTableForReport("SELECT_Report_OverdueDebt", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_Detail1Book157_AccDt1(ByVal fromDate As DateTime, ByVal toDate As DateTime, ByVal strAccDt1 As String, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            actionOnRecord = "Detail1Book_AccDt1_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            ' Nothing as well as an empty string skips this line, because VB string comparison
            ' treats Nothing as equal to String.Empty. In that case the query gets no @strAccDt1
            ' at all rather than an empty filter. This is the only filter in the class that is
            ' added or left out at run time.
            If strAccDt1 <> String.Empty Then
                listPara.Add(New SqlParamValueEntity("@strAccDt1", strAccDt1))
            End If

            ' No other method in this class names this query.
            table = GetTableForReport("SELECT_Report_GeneralBook_Detail157_AccDt1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Date range only.
    ''' </summary>
    Public Shared Function TableRpt_ItemDetailBook(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' @ToDateHome is added before @FromDateHome here and in TableRpt_ItemSummaryBook, the
            ' reverse of every other method.
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            ' Two entries reach SELECT_Report_ItemDetailBook, with the end date first.
            table = GetTableForReport("SELECT_Report_ItemDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Date range only, in the same reversed order as the detail book.
    ''' </summary>
    Public Shared Function TableRpt_ItemSummaryBook(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' Same reversed order as TableRpt_ItemDetailBook.
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            ' Two entries reach the summary query, with the end date first.
            table = GetTableForReport("SELECT_Report_ItemSummaryBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#Region " Report Financial "

    ''' <summary>
    ''' The three flags go to the query as Boolean parameters, with an empty action code.
    ''' </summary>
    Public Shared Function TableRpt_TrialBalance(ByVal fromDate As Date, ByVal toDate As Date, ByVal Lang As String, ByVal debtBalance As Boolean, ByVal accumulate As Boolean, ByVal subAccount As Boolean) As DataTable
        Try
            actionOnRecord = String.Empty

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Worked example: passing False for all three flags still sends six entries, because a
            ' False flag is sent as a value, not left out.
            listPara.Add(New SqlParamValueEntity("@DebtBalance", debtBalance))
            listPara.Add(New SqlParamValueEntity("@Accumulate", accumulate))
            listPara.Add(New SqlParamValueEntity("@SubAccount", subAccount))
            ' The order is the code, the range, then the three flags.
            table = GetTableForReport("SELECT_Report_TrialBalance", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_FinancialInterpretation_Year(ByVal year As Integer) As DataTable
        Try
            actionOnRecord = "@Year"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@Year", year))
            ' No code entry precedes @Year here.
            table = GetTableForReport("SELECT_Report_FinancialInterpretation", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Balance sheet over the date range, with an empty action code.
    ''' </summary>
    Public Shared Function TableRpt_BalanceSheet(ByVal fromDate As Date, ByVal toDate As Date, ByVal Lang As String) As DataTable
        Try
            actionOnRecord = String.Empty

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Four entries: the empty code, the range and @Lang.
            listPara.Add(New SqlParamValueEntity("@Lang", Lang))

            table = GetTableForReport("SELECT_Report_BalanceSheet", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Monthly cash flow statement.
    ''' </summary>
    Public Shared Function TableRpt_CashFlowStatement_Month(ByVal fromDate As Date, ByVal toDate As Date, ByVal Lang As String) As DataTable
        Try
            ' The grain comes only from this action code. The period itself comes from fromDate
            ' and toDate, and nothing here checks that the range spans one month.
            actionOnRecord = "@Month"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@Lang", Lang))

            ' Four entries: the code, the range and @Lang. The quarter and year calls send the
            ' same names to this query.
            table = GetTableForReport("SELECT_Report_CashFlowStatement", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Quarterly cash flow statement.
    ''' </summary>
    Public Shared Function TableRpt_CashFlowStatement_Quarter(ByVal fromDate As Date, ByVal toDate As Date, ByVal Lang As String) As DataTable
        Try
            ' Quarter grain for the same query. Nothing here checks that the dates cover one
            ' quarter.
            actionOnRecord = "@Quarter"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@Lang", Lang))

            ' The query and the four names are the same as in the month call; only the code
            ' differs.
            table = GetTableForReport("SELECT_Report_CashFlowStatement", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Yearly cash flow statement.
    ''' </summary>
    Public Shared Function TableRpt_CashFlowStatement_Year(ByVal fromDate As Date, ByVal toDate As Date, ByVal Lang As String) As DataTable
        Try
            ' Year grain. The date range is passed as given.
            actionOnRecord = "@Year"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@Lang", Lang))

            ' The same four names again, with "@Year" as the code.
            table = GetTableForReport("SELECT_Report_CashFlowStatement", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Monthly income statement.
    ''' </summary>
    Public Shared Function TableRpt_IncomeStatement_Month(ByVal fromDate As Date, ByVal toDate As Date, ByVal Lang As String) As DataTable
        Try
            ' Month grain for the income statement. As with the cash flow calls, the dates are not
            ' matched to the grain here.
            actionOnRecord = "@Month"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@Lang", Lang))

            ' The three income statement variants share this query.
            table = GetTableForReport("SELECT_Report_IncomeStatement", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Quarterly income statement.
    ''' </summary>
    Public Shared Function TableRpt_IncomeStatement_Quarter(ByVal fromDate As Date, ByVal toDate As Date, ByVal Lang As String) As DataTable
        Try
            ' Quarter grain. The range comes from the caller.
            actionOnRecord = "@Quarter"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@Lang", Lang))

            ' Four entries, the same names as in the month call.
            table = GetTableForReport("SELECT_Report_IncomeStatement", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Yearly income statement.
    ''' </summary>
    Public Shared Function TableRpt_IncomeStatement_Year(ByVal fromDate As Date, ByVal toDate As Date, ByVal Lang As String) As DataTable
        Try
            ' Year grain. The range comes from the caller.
            actionOnRecord = "@Year"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@Lang", Lang))

            ' Four entries, the same names as in the month call.
            table = GetTableForReport("SELECT_Report_IncomeStatement", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#Region " Report Other Book "

    ''' <summary>
    ''' Date range with an empty action code.
    ''' </summary>
    Public Shared Function TableRpt_GeneralJournal(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = String.Empty

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Three entries: the empty code and the range.
            table = GetTableForReport("SELECT_Report_GeneralJournal", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same inputs as TableRpt_GeneralJournal but a different query.
    ''' </summary>
    Public Shared Function TableRpt_GeneralJournal2(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = String.Empty

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' SELECT_Report_GeneralJournal_01 is a separate query from
            ' SELECT_Report_GeneralJournal; the two lists are identical.
            table = GetTableForReport("SELECT_Report_GeneralJournal_01", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Date range with an empty action code.
    ''' </summary>
    Public Shared Function TableRpt_CashReceiptJournal(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = String.Empty

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Three entries: the empty code and the range.
            table = GetTableForReport("SELECT_Report_CashReceiptJournal", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Date range with an empty action code.
    ''' </summary>
    Public Shared Function TableRpt_CashPaymentsJournal(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = String.Empty

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Three entries, the same layout as the receipt journal.
            table = GetTableForReport("SELECT_Report_CashPaymentsJournal", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Date range with an empty action code.
    ''' </summary>
    Public Shared Function TableRpt_PurchaseJournal(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = String.Empty


            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Three entries: the empty code and the range.
            table = GetTableForReport("SELECT_Report_PurchaseJournal", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Date range with an empty action code.
    ''' </summary>
    Public Shared Function TableRpt_SaleJournal(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = String.Empty

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Three entries: the empty code and the range.
            table = GetTableForReport("SELECT_Report_SaleJournal", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function TableRpt_GeneralLedger(ByVal fromDate As Date, ByVal toDate As Date, ByVal accountID As String, ByVal currencyID As String) As DataTable
        Try
            actionOnRecord = String.Empty

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@AccountID", accountID))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", currencyID))
            table = GetTableForReport("SELECT_Report_GeneralLedger", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_GeneralLedger_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal currencyID As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", currencyID))
            table = GetTableForReport("SELECT_Report_GeneralLedger", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function TableRpt_GeneralLedger_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAcc As String, ByVal currencyID As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strAcc", strAcc))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", currencyID))
            table = GetTableForReport("SELECT_Report_GeneralLedger", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' No account filter.
    ''' </summary>
    Public Shared Function TableRpt_AccountDetailBook_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal currencyID As String, ByVal lang As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", currencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            ' Four entries. The _Some call adds @strAccDt1 after the range.
            table = GetTableForReport("SELECT_Report_AccountDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_AccountDetailBook_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAccDt1 As String, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strAccDt1", strAccDt1))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            table = GetTableForReport("SELECT_Report_AccountDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' No account filter.
    ''' </summary>
    Public Shared Function TableRpt_LoanDetailBook_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            ' Four entries, with no code.
            table = GetTableForReport("SELECT_Report_LoanDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_LoanDetailBook_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAccDt1Dt2 As String, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Sent as @strAccDt12, the same name the Detail2 and DebtComparing2 filters use.
            listPara.Add(New SqlParamValueEntity("@strAccDt12", strAccDt1Dt2))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            table = GetTableForReport("SELECT_Report_LoanDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Date range only.
    ''' </summary>
    Public Shared Function TableRpt_WorkingCapitalDetailBook(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Two entries only: the range.
            table = GetTableForReport("SELECT_Report_WorkingCapitalDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Date range only.
    ''' </summary>
    Public Shared Function TableRpt_ProductionCostBook(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Two entries only: the range.
            table = GetTableForReport("SELECT_Report_ProductionCostBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Date range only.
    ''' </summary>
    Public Shared Function TableRpt_VATmonitoringBook(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Two entries only: the range.
            table = GetTableForReport("SELECT_Report_VATmonitoringBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function TableRpt_PaymentDetailBook_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            ' A local string is used. "PaymentDetailBook" versus "PaymentCurrencyBook" is the only
            ' difference between this report and the currency book on the same query.
            Dim action As String = "PaymentDetailBook"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", action))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            ' This query is shared by four calls, the detail and currency books, each with an _All
            ' and a _Some form.
            table = GetTableForReport("SELECT_Report_PaymentDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_PaymentDetailBook_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAccDt1 As String, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try

            Dim action As String = "PaymentDetailBook"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", action))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strAccDt1", strAccDt1))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            table = GetTableForReport("SELECT_Report_PaymentDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Currency book on the payment detail query.
    ''' </summary>
    Public Shared Function TableRpt_PaymentCurrencyBook_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try
            ' Same query, dates, currency and language as TableRpt_PaymentDetailBook_All. Only the
            ' action code differs.
            Dim action As String = "PaymentCurrencyBook"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", action))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            ' This is the same query the detail book uses.
            table = GetTableForReport("SELECT_Report_PaymentDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Filtered currency book. Only the action code separates it from
    ''' TableRpt_PaymentDetailBook_Some.
    ''' </summary>
    Public Shared Function TableRpt_PaymentCurrencyBook_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAccDt1 As String, ByVal CurrencyID As String, ByVal lang As String) As DataTable
        Try

            Dim action As String = "PaymentCurrencyBook"
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", action))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strAccDt1", strAccDt1))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", CurrencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            ' Six entries, matching TableRpt_PaymentDetailBook_Some apart from the code.
            table = GetTableForReport("SELECT_Report_PaymentDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' All products, with its own action code.
    ''' </summary>
    Public Shared Function TableRpt_ProductDetailBook_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal lang As String) As DataTable
        Try
            ' The _Some variant sends "ProductDetailBook_Some" instead. TableRpt_StockCard_All
            ' reuses this string on its own query.
            actionOnRecord = "ProductDetailBook_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            ' Four entries: the code, the range and @Lang.
            table = GetTableForReport("SELECT_Report_ProductDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The store/product filter is passed as one string, under a different action code from the
    ''' _All call.
    ''' </summary>
    Public Shared Function TableRpt_ProductDetailBook_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strStoreID_ProductID As String, ByVal lang As String) As DataTable
        Try
            actionOnRecord = "ProductDetailBook_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' The combined store/product filter goes out under @strStoreID_ProductID, the name
            ' TableRpt_StockCard_Some also uses.
            listPara.Add(New SqlParamValueEntity("@strStoreID_ProductID", strStoreID_ProductID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            ' Five entries, on the same query as the _All call.
            table = GetTableForReport("SELECT_Report_ProductDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region " Report Business & ... "

    Public Shared Function TableRpt_CompanyIncomeTax(ByVal year As Integer) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@Year", year))
            table = GetTableForReport("SELECT_Report_CompanyIncomeTax", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region " Report Tax "

    ''' <summary>
    ''' The input and output sheets share this query and differ only in the action code.
    ''' </summary>
    Public Shared Function TableRpt_VatSheet_Input(ByVal fromDate As Date, ByVal toDate As Date, ByVal hideVoucherInfo As Boolean) As DataTable
        Try
            ' The input code is reused by TableRpt_VatSheet_Input_Excel, and the output code by
            ' both output variants.
            actionOnRecord = "VatSheet_Input"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' hideVoucherInfo is a Boolean, so False is sent as a value rather than left out,
            ' giving four entries either way.
            listPara.Add(New SqlParamValueEntity("@HideVoucherInfo", hideVoucherInfo))
            table = GetTableForReport("SELECT_Report_VatSheet", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Output counterpart of TableRpt_VatSheet_Input.
    ''' </summary>
    Public Shared Function TableRpt_VatSheet_Output(ByVal fromDate As Date, ByVal toDate As Date, ByVal hideVoucherInfo As Boolean) As DataTable
        Try
            actionOnRecord = "VatSheet_Output"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@HideVoucherInfo", hideVoucherInfo))
            ' Four entries, the same as in the input call except for the code.
            table = GetTableForReport("SELECT_Report_VatSheet", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_VatSheet_Input_Excel(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = "VatSheet_Input"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Three entries: the code and the range.
            table = GetTableForReport("SELECT_Report_VatSheet_Excel", listPara)
            ' The input and output variants give the table the same name, so a caller cannot tell
            ' them apart by TableName. Anything that finds the table by name depends on this exact
            ' string.
            table.TableName = "SELECT_Report_VatSheet_Excel"
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Spreadsheet form of the output sheet. Its list matches the input spreadsheet's list except
    ''' for the code.
    ''' </summary>
    Public Shared Function TableRpt_VatSheet_Output_Excel(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = "VatSheet_Output"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Three entries: the code and the range.
            table = GetTableForReport("SELECT_Report_VatSheet_Excel", listPara)
            ' Same name as the input variant. See TableRpt_VatSheet_Input_Excel.
            table.TableName = "SELECT_Report_VatSheet_Excel"
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Month and year, with an empty action code.
    ''' </summary>
    Public Shared Function TableRpt_TaxDeclareReport(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            actionOnRecord = String.Empty

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            ' Worked example: month 1 gives @ActionOnRecord as an empty string, @Month = 1 and
            ' @Year, three entries.
            listPara.Add(New SqlParamValueEntity("@Month", month))
            listPara.Add(New SqlParamValueEntity("@Year", year))
            table = GetTableForReport("SELECT_Report_TaxDeclareReport", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#Region " Report Inventory "

    ''' <summary>
    ''' By store, all stores.
    ''' </summary>
    Public Shared Function TableRpt_InventoryDetail_Store_All(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            ' The six InventoryDetail codes pair Store, Category or Product with All or Some. Each
            ' _Some call in this group adds one filter named for its part: @strStore, @strCategory
            ' or @strProduct.
            actionOnRecord = "InventoryDetail_Store_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' All six InventoryDetail calls share this query.
            table = GetTableForReport("SELECT_Report_InventoryDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' By store. strStore is passed as one string.
    ''' </summary>
    Public Shared Function TableRpt_InventoryDetail_Store_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strStore As String) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Store_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Four entries. strStore is sent as one string.
            listPara.Add(New SqlParamValueEntity("@strStore", strStore))
            table = GetTableForReport("SELECT_Report_InventoryDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' By category, all categories.
    ''' </summary>
    Public Shared Function TableRpt_InventoryDetail_Category_All(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Category_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Three entries: the code and the range.
            table = GetTableForReport("SELECT_Report_InventoryDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' By category, filtered with strCategory.
    ''' </summary>
    Public Shared Function TableRpt_InventoryDetail_Category_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strCategory As String) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Category_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Four entries, with the filter last.
            listPara.Add(New SqlParamValueEntity("@strCategory", strCategory))
            table = GetTableForReport("SELECT_Report_InventoryDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' By product, all products.
    ''' </summary>
    Public Shared Function TableRpt_InventoryDetail_Product_All(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Product_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Three entries: the code and the range.
            table = GetTableForReport("SELECT_Report_InventoryDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' By product, filtered with strProduct.
    ''' </summary>
    Public Shared Function TableRpt_InventoryDetail_Product_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strProduct As String) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Product_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Four entries, with the filter last.
            listPara.Add(New SqlParamValueEntity("@strProduct", strProduct))
            table = GetTableForReport("SELECT_Report_InventoryDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Summary by store, using the detail action codes.
    ''' </summary>
    Public Shared Function TableRpt_InventorySummary_Store_All(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            ' The InventoryDetail_* codes are reused unchanged by the InventorySummary,
            ' InventorySummary_Summary, Import_ExportDetail, Import_Export,
            ' OffBalanceInventoryDetail and OffBalanceInventorySummary calls. Editing one string
            ' here therefore touches only this query's input, not the others.
            actionOnRecord = "InventoryDetail_Store_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' The six InventorySummary calls share this query and send the same codes and filters
            ' as the detail calls.
            table = GetTableForReport("SELECT_Report_InventorySummary", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Summary for the given stores.
    ''' </summary>
    Public Shared Function TableRpt_InventorySummary_Store_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strStore As String) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Store_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Four entries, with @strStore last.
            listPara.Add(New SqlParamValueEntity("@strStore", strStore))
            table = GetTableForReport("SELECT_Report_InventorySummary", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Summary by category.
    ''' </summary>
    Public Shared Function TableRpt_InventorySummary_Category_All(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Category_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Three entries: the code and the range.
            table = GetTableForReport("SELECT_Report_InventorySummary", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Summary for the given categories.
    ''' </summary>
    Public Shared Function TableRpt_InventorySummary_Category_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strCategory As String) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Category_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Four entries, with @strCategory last.
            listPara.Add(New SqlParamValueEntity("@strCategory", strCategory))
            table = GetTableForReport("SELECT_Report_InventorySummary", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Summary by product.
    ''' </summary>
    Public Shared Function TableRpt_InventorySummary_Product_All(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Product_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Three entries: the code and the range.
            table = GetTableForReport("SELECT_Report_InventorySummary", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Summary for the given products.
    ''' </summary>
    Public Shared Function TableRpt_InventorySummary_Product_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strProduct As String) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Product_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Four entries, with @strProduct last.
            listPara.Add(New SqlParamValueEntity("@strProduct", strProduct))
            table = GetTableForReport("SELECT_Report_InventorySummary", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Stock card for all products.
    ''' </summary>
    Public Shared Function TableRpt_StockCard_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal lang As String) As DataTable
        Try
            ' Reuses the ProductDetailBook_All code from TableRpt_ProductDetailBook_All for a
            ' different query.
            actionOnRecord = "ProductDetailBook_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            ' Four entries: the code, the range and @Lang.
            table = GetTableForReport("SELECT_Report_StockCard", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Stock card filtered by store/product.
    ''' </summary>
    Public Shared Function TableRpt_StockCard_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strStoreID_ProductID As String, ByVal lang As String) As DataTable
        Try
            ' Reuses the ProductDetailBook_Some code. The store/product filter string is passed as
            ' one value.
            actionOnRecord = "ProductDetailBook_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Five entries, with the filter before @Lang.
            listPara.Add(New SqlParamValueEntity("@strStoreID_ProductID", strStoreID_ProductID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            table = GetTableForReport("SELECT_Report_StockCard", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Import detail by store, using the SELECT_Report_Import_ExportDetail query.
    ''' </summary>
    Public Shared Function TableRpt_ImportDetail_Store_All(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Store_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' All six ImportDetail calls send the InventoryDetail codes to this query.
            table = GetTableForReport("SELECT_Report_Import_ExportDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Import detail for the given stores.
    ''' </summary>
    Public Shared Function TableRpt_ImportDetail_Store_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strStore As String) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Store_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strStore", strStore))
            ' Four entries, with @strStore last.
            table = GetTableForReport("SELECT_Report_Import_ExportDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Import detail by category.
    ''' </summary>
    Public Shared Function TableRpt_ImportDetail_Category_All(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Category_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Three entries: the code and the range.
            table = GetTableForReport("SELECT_Report_Import_ExportDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Import detail for the given categories.
    ''' </summary>
    Public Shared Function TableRpt_ImportDetail_Category_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strCategory As String) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Category_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strCategory", strCategory))
            ' Four entries, with @strCategory last.
            table = GetTableForReport("SELECT_Report_Import_ExportDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Import detail by product.
    ''' </summary>
    Public Shared Function TableRpt_ImportDetail_Product_All(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Product_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Three entries: the code and the range.
            table = GetTableForReport("SELECT_Report_Import_ExportDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Import detail for the given products.
    ''' </summary>
    Public Shared Function TableRpt_ImportDetail_Product_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strProduct As String) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Product_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strProduct", strProduct))
            ' Four entries, with @strProduct last.
            table = GetTableForReport("SELECT_Report_Import_ExportDetail", listPara)

            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Export detail by store, using SELECT_Report_Import_Export.
    ''' </summary>
    Public Shared Function TableRpt_ExportDetail_Store_All(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Store_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' All six ExportDetail calls go to SELECT_Report_Import_Export, a different name from
            ' SELECT_Report_Import_ExportDetail, which the import calls use.
            table = GetTableForReport("SELECT_Report_Import_Export", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Export detail for the given stores.
    ''' </summary>
    Public Shared Function TableRpt_ExportDetail_Store_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strStore As String) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Store_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strStore", strStore))
            ' Four entries, with @strStore last.
            table = GetTableForReport("SELECT_Report_Import_Export", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Export detail by category.
    ''' </summary>
    Public Shared Function TableRpt_ExportDetail_Category_All(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Category_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Three entries: the code and the range.
            table = GetTableForReport("SELECT_Report_Import_Export", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Export detail for the given categories.
    ''' </summary>
    Public Shared Function TableRpt_ExportDetail_Category_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strCategory As String) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Category_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strCategory", strCategory))
            ' Four entries, with @strCategory last.
            table = GetTableForReport("SELECT_Report_Import_Export", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Export detail by product.
    ''' </summary>
    Public Shared Function TableRpt_ExportDetail_Product_All(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Product_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Three entries: the code and the range.
            table = GetTableForReport("SELECT_Report_Import_Export", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Export detail for the given products.
    ''' </summary>
    Public Shared Function TableRpt_ExportDetail_Product_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strProduct As String) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Product_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strProduct", strProduct))
            ' Four entries, with @strProduct last.
            table = GetTableForReport("SELECT_Report_Import_Export", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Store summary of the summary query.
    ''' </summary>
    Public Shared Function TableRpt_InventorySummary_SummaryStore_All(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Store_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' SELECT_Report_InventorySummary_Summary is used only by the two SummaryStore calls.
            table = GetTableForReport("SELECT_Report_InventorySummary_Summary", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Filtered by strStore.
    ''' </summary>
    Public Shared Function TableRpt_InventorySummary_SummaryStore_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strStore As String) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Store_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' Four entries, with @strStore last.
            listPara.Add(New SqlParamValueEntity("@strStore", strStore))
            table = GetTableForReport("SELECT_Report_InventorySummary_Summary", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region " Report Sale "
    ''' <summary>
    ''' All products.
    ''' </summary>
    Public Shared Function TableRpt_SaleDetailBook_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal lang As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' The code is a literal, so this method neither reads nor changes the shared
            ' actionOnRecord.
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", "ProductDetailBook"))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            ' The product and customer sale detail calls share this query and are told apart by
            ' their literal code.
            table = GetTableForReport("SELECT_Report_SaleDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_SaleDetailBook_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strProductID As String, ByVal lang As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", "ProductDetailBook"))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' TableRpt_PrimeCostDetail_Some also sends a filter under @strProductID, to its own
            ' query.
            listPara.Add(New SqlParamValueEntity("@strProductID", strProductID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            table = GetTableForReport("SELECT_Report_SaleDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' By customer, all customers.
    ''' </summary>
    Public Shared Function TableRpt_SaleDetailBook_Customer_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal lang As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' The customer variants send this code instead of "ProductDetailBook" to the same
            ' SELECT_Report_SaleDetail query. This is the only difference from the product
            ' variants apart from the filter name.
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", "AccDt1DetailBook_Detail1"))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            ' Four entries: the customer code, the range and @Lang.
            table = GetTableForReport("SELECT_Report_SaleDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' By customer, filtered.
    ''' </summary>
    Public Shared Function TableRpt_SaleDetailBook_Customer_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strDetail1ID As String, ByVal lang As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", "AccDt1DetailBook_Detail1"))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' strDetail1ID goes out as @strDt1, the name the Dt1 filters elsewhere in this class
            ' use.
            listPara.Add(New SqlParamValueEntity("@strDt1", strDetail1ID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            ' Five entries, with @strDt1 before @Lang.
            table = GetTableForReport("SELECT_Report_SaleDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Summary by product.
    ''' </summary>
    Public Shared Function TableRpt_SaleSummaryBook(ByVal fromDate As Date, ByVal toDate As Date, ByVal lang As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", "ProductDetailBook"))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            ' TableRpt_SaleSummaryBook_Customer also uses SELECT_Report_SaleSummaryBook_Product.
            table = GetTableForReport("SELECT_Report_SaleSummaryBook_Product", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Summary on the same query, under the customer code.
    ''' </summary>
    Public Shared Function TableRpt_SaleSummaryBook_Customer(ByVal fromDate As Date, ByVal toDate As Date, ByVal lang As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' Same query as TableRpt_SaleSummaryBook. The action code is the only difference.
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", "AccDt1DetailBook_Detail1"))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            ' Four entries, matching TableRpt_SaleSummaryBook apart from the code.
            table = GetTableForReport("SELECT_Report_SaleSummaryBook_Product", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region " Report Prime Cost  "

    ''' <summary>
    ''' Month and year only.
    ''' </summary>
    Public Shared Function TableRpt_PrimeCostGeneral(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' Two entries, with no code and no range.
            listPara.Add(New SqlParamValueEntity("@Month", month))
            listPara.Add(New SqlParamValueEntity("@Year", year))
            table = GetTableForReport("SELECT_Report_PrimeCostGeneral", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' All products for the month.
    ''' </summary>
    Public Shared Function TableRpt_PrimeCostDetail_All(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@Month", month))
            listPara.Add(New SqlParamValueEntity("@Year", year))
            ' This query is shared with the _Some call.
            table = GetTableForReport("SELECT_Report_PrimeCostDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_PrimeCostDetail_Some(ByVal strProductID As String, ByVal month As Integer, ByVal year As Integer) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@strProductID", strProductID))
            listPara.Add(New SqlParamValueEntity("@Month", month))
            listPara.Add(New SqlParamValueEntity("@Year", year))
            table = GetTableForReport("SELECT_Report_PrimeCostDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region
#Region "Off Balance Report"
    ''' <summary>
    ''' type is passed as given and is added after the dates.
    ''' </summary>
    Public Shared Function TableRpt_OffBalanceInventoryDetail_Store_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal type As Integer) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Store_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            ' @type is an Integer added last, after the range. Its value goes out as given.
            listPara.Add(New SqlParamValueEntity("@type", type))
            table = GetTableForReport("SELECT_Report_OffBalanceInventoryDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Filtered by strStore, plus type.
    ''' </summary>
    Public Shared Function TableRpt_OffBalanceInventoryDetail_Store_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strStore As String, ByVal type As Integer) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Store_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strStore", strStore))
            listPara.Add(New SqlParamValueEntity("@type", type))
            ' Five entries: the code, the range, @strStore and @type.
            table = GetTableForReport("SELECT_Report_OffBalanceInventoryDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' By category, plus type.
    ''' </summary>
    Public Shared Function TableRpt_OffBalanceInventoryDetail_Category_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal type As Integer) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Category_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@type", type))
            ' Four entries, with @type last.
            table = GetTableForReport("SELECT_Report_OffBalanceInventoryDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Filtered by strCategory, plus type.
    ''' </summary>
    Public Shared Function TableRpt_OffBalanceInventoryDetail_Category_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strCategory As String, ByVal type As Integer) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Category_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strCategory", strCategory))
            listPara.Add(New SqlParamValueEntity("@type", type))
            ' Five entries, with @strCategory before @type.
            table = GetTableForReport("SELECT_Report_OffBalanceInventoryDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' By product, plus type.
    ''' </summary>
    Public Shared Function TableRpt_OffBalanceInventoryDetail_Product_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal type As Integer) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Product_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@type", type))
            ' Four entries, with @type last.
            table = GetTableForReport("SELECT_Report_OffBalanceInventoryDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Filtered by strProduct, plus type.
    ''' </summary>
    Public Shared Function TableRpt_OffBalanceInventoryDetail_Product_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strProduct As String, ByVal type As Integer) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Product_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strProduct", strProduct))
            listPara.Add(New SqlParamValueEntity("@type", type))
            ' Five entries, with @strProduct before @type.
            table = GetTableForReport("SELECT_Report_OffBalanceInventoryDetail", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Summary by store, plus type.
    ''' </summary>
    Public Shared Function TableRpt_OffBalanceInventorySummary_Store_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal type As Integer) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Store_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@type", type))
            ' The six OffBalanceInventorySummary calls share this query, each with the matching
            ' InventoryDetail code.
            table = GetTableForReport("SELECT_Report_OffBalanceInventorySummary", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Summary for the given stores.
    ''' </summary>
    Public Shared Function TableRpt_OffBalanceInventorySummary_Store_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strStore As String, ByVal type As Integer) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Store_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strStore", strStore))
            listPara.Add(New SqlParamValueEntity("@type", type))
            ' Five entries, with @type last.
            table = GetTableForReport("SELECT_Report_OffBalanceInventorySummary", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Summary by category.
    ''' </summary>
    Public Shared Function TableRpt_OffBalanceInventorySummary_Category_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal type As Integer) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Category_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@type", type))
            ' Four entries, with @type last.
            table = GetTableForReport("SELECT_Report_OffBalanceInventorySummary", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Summary for the given categories.
    ''' </summary>
    Public Shared Function TableRpt_OffBalanceInventorySummary_Category_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strCategory As String, ByVal type As Integer) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Category_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strCategory", strCategory))
            listPara.Add(New SqlParamValueEntity("@type", type))
            ' Five entries, with @type last.
            table = GetTableForReport("SELECT_Report_OffBalanceInventorySummary", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Summary by product.
    ''' </summary>
    Public Shared Function TableRpt_OffBalanceInventorySummary_Product_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal type As Integer) As DataTable
        Try
            actionOnRecord = "InventoryDetail_Product_All"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@type", type))
            ' Four entries, with @type last.
            table = GetTableForReport("SELECT_Report_OffBalanceInventorySummary", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Summary for the given products.
    ''' </summary>
    Public Shared Function TableRpt_OffBalanceInventorySummary_Product_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strProduct As String, ByVal type As Integer) As DataTable
        Try

            actionOnRecord = "InventoryDetail_Product_Some"

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strProduct", strProduct))
            listPara.Add(New SqlParamValueEntity("@type", type))
            ' Five entries, with @type last.
            table = GetTableForReport("SELECT_Report_OffBalanceInventorySummary", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' No account filter and no action code.
    ''' </summary>
    Public Shared Function TableRpt_OffBalanceDetailBook_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal currencyID As String, ByVal lang As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", currencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            ' Four entries: the range, @CurrencyID and @Lang.
            table = GetTableForReport("SELECT_Report_OffBalanceDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_OffBalanceDetailBook_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAccDt1 As String, ByVal currencyID As String, ByVal lang As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strAccDt1", strAccDt1))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", currencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            table = GetTableForReport("SELECT_Report_OffBalanceDetailBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' No account filter.
    ''' </summary>
    Public Shared Function TableRpt_OffBalanceSummaryBook_All(ByVal fromDate As Date, ByVal toDate As Date, ByVal currencyID As String, ByVal lang As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", currencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            ' Four entries. The _Some call adds @strAcc after the range.
            table = GetTableForReport("SELECT_Report_OffBalanceSummaryBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function TableRpt_OffBalanceSummaryBook_Some(ByVal fromDate As Date, ByVal toDate As Date, ByVal strAcc As String, ByVal currencyID As String, ByVal lang As String) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))
            listPara.Add(New SqlParamValueEntity("@strAcc", strAcc))
            listPara.Add(New SqlParamValueEntity("@CurrencyID", currencyID))
            listPara.Add(New SqlParamValueEntity("@Lang", lang))
            table = GetTableForReport("SELECT_Report_OffBalanceSummaryBook", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Account list, with no parameters.
    ''' </summary>
    Public Shared Function TableRpt_Account() As DataTable
        Try

            Dim table As New DataTable
            ' Nothing, not an empty list, is passed for this report because it takes no filters.
            table = GetTableForReport("SELECT_Report_Account", Nothing)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' objectGroupID is passed as an Integer.
    ''' </summary>
    Public Shared Function TableRpt_Detail1(ByVal objectGroupID As Integer) As DataTable
        Try
            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' objectGroupID is an Integer, so a value of 0 is sent as 0 rather than left out.
            listPara.Add(New SqlParamValueEntity("@ObjectGroupID", objectGroupID))
            table = GetTableForReport("SELECT_Report_Detail1", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_Invoice_P(ByVal _action As String, ByVal ID As String) As DataTable
        Try
            ' The caller chooses the action code. It is stored in the shared field before being
            ' sent, so any text the caller passes reaches the query unchanged.
            actionOnRecord = _action

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ActionOnRecord", actionOnRecord))
            listPara.Add(New SqlParamValueEntity("@ID", ID))
            ' Three methods share this query name, told apart only by which entries their lists
            ' hold.
            table = GetTableForReport("SELECT_Report_Invoice", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_Invoice(ByVal ID As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList

            listPara.Add(New SqlParamValueEntity("@ID", ID))

            table = GetTableForReport("SELECT_Report_Invoice", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function TableRpt_InvoiceViewPrint(ByVal ID As String, ByVal seriNumber As String, ByVal invoiceNumber As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("@ID", ID))
            listPara.Add(New SqlParamValueEntity("@SeriNumber", seriNumber))
            listPara.Add(New SqlParamValueEntity("@InvoiceNumber", invoiceNumber))
            table = GetTableForReport("SELECT_Report_Invoice", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The issue report for one invoice tool ID.
    ''' </summary>
    Public Shared Function TableRpt_InvoiceIssue(ByVal strID As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' strID goes out as @InvoiceToolID.
            listPara.Add(New SqlParamValueEntity("@InvoiceToolID", strID))
            ' One entry reaches SELECT_Report_InvoiceIssue.
            table = GetTableForReport("SELECT_Report_InvoiceIssue", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Free-form voucher search. Each criterion arrives as an operator string plus a value, and
    ''' both go to the query as separate parameter values. The operators are never joined into query
    ''' text in this method. strAND_OR travels the same way, so how the criteria combine is decided
    ''' by the query, not here. Empty operators or values are still sent.
    ''' </summary>
    Public Shared Function TableRpt_ResultQueryData(ByVal strAmountType As String, ByVal strOperator As String, ByVal amount As Double, _
                                  ByVal operatorDebitAccount As String, ByVal debitAccount As String, _
                                  ByVal OperatorDebitDetail1 As String, ByVal DebitDetail1 As String, _
                                  ByVal operatorDebitDetail2 As String, ByVal DebitDetail2 As String, _
                                  ByVal OperatorCreditAccount As String, ByVal CreditAccount As String, _
                                  ByVal operatorCreditDetail1 As String, ByVal CreditDetail1 As String, _
                                  ByVal operatorCreditDetail2 As String, ByVal CreditDetail2 As String, _
                                  ByVal operatorObjectName As String, ByVal objectName As String, _
                                  ByVal operatorContent As String, ByVal Content As String, _
                                  ByVal voucherType As String, ByVal operatorVoucherNumber As String, ByVal voucherNumber As String, ByVal [date] As Date, _
                                  ByVal strAND_OR As String, ByVal fromDate As Date, ByVal toDate As Date) As DataTable

        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' Parameter names are sent exactly as written, with mixed casing:
            ' @OperatorDebitDetail1 and @DebitDetail1 beside @operatorDebitDetail2,
            ' @OperatorCreditAccount beside @operatorCreditDetail1. Renaming any of them changes
            ' which parameter the query receives.
            listPara.Add(New SqlParamValueEntity("@strAmountType", strAmountType))
            listPara.Add(New SqlParamValueEntity("@strOperator", strOperator))
            ' amount is a Double, so 0 is sent as a value, not left out. Whether a zero amount
            ' means no filter is not decided in this method.
            listPara.Add(New SqlParamValueEntity("@amount", amount))
            ' From here each criterion is added as an operator entry followed by its value entry,
            ' so the list stays in pairs.
            listPara.Add(New SqlParamValueEntity("@operatorDebitAccount", operatorDebitAccount))
            listPara.Add(New SqlParamValueEntity("@debitAccount", debitAccount))
            listPara.Add(New SqlParamValueEntity("@OperatorDebitDetail1", OperatorDebitDetail1))
            listPara.Add(New SqlParamValueEntity("@DebitDetail1", DebitDetail1))
            listPara.Add(New SqlParamValueEntity("@operatorDebitDetail2", operatorDebitDetail2))
            listPara.Add(New SqlParamValueEntity("@DebitDetail2", DebitDetail2))

            listPara.Add(New SqlParamValueEntity("@OperatorCreditAccount", OperatorCreditAccount))
            listPara.Add(New SqlParamValueEntity("@CreditAccount", CreditAccount))
            listPara.Add(New SqlParamValueEntity("@operatorCreditDetail1", operatorCreditDetail1))
            listPara.Add(New SqlParamValueEntity("@CreditDetail1", CreditDetail1))
            listPara.Add(New SqlParamValueEntity("@operatorCreditDetail2", operatorCreditDetail2))
            listPara.Add(New SqlParamValueEntity("@CreditDetail2", CreditDetail2))

            listPara.Add(New SqlParamValueEntity("@operatorObjectName", operatorObjectName))
            listPara.Add(New SqlParamValueEntity("@objectName", objectName))
            listPara.Add(New SqlParamValueEntity("@operatorContent", operatorContent))
            listPara.Add(New SqlParamValueEntity("@Content", Content))
            ' voucherType has no operator partner, unlike the criteria around it.
            listPara.Add(New SqlParamValueEntity("@voucherType", voucherType))
            listPara.Add(New SqlParamValueEntity("@operatorVoucherNumber", operatorVoucherNumber))
            listPara.Add(New SqlParamValueEntity("@voucherNumber", voucherNumber))
            ' [date] is bracketed because Date is a VB keyword. The value goes out as @Date,
            ' separate from the @FromDateHome/@ToDateHome range added below.
            listPara.Add(New SqlParamValueEntity("@Date", [date]))
            ' The combining word goes last among the criteria, just before the range.
            listPara.Add(New SqlParamValueEntity("@strAND_OR", strAND_OR))
            listPara.Add(New SqlParamValueEntity("@FromDateHome", fromDate))
            listPara.Add(New SqlParamValueEntity("@ToDateHome", toDate))

            ' Twenty-six entries in all, one for each parameter of the method, in the same order
            ' as the signature.
            table = GetTableForReport("SELECT_Report_ResultQueryData", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#Region "  HR  "
    ''' <summary>
    ''' Month, year, salary type and user go to the query unchecked.
    ''' </summary>
    Public Shared Function TableRpt_Payroll(ByVal month As Integer, ByVal year As Integer, ByVal salaryTypeID As Integer, ByVal userID As String) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' Four entries in this order: @Month, @Year, @SalaryTypeID and @UserID. There is no
            ' code and no range.
            listPara.Add(New SqlParamValueEntity("@Month", month))
            listPara.Add(New SqlParamValueEntity("@Year", year))
            listPara.Add(New SqlParamValueEntity("@SalaryTypeID", salaryTypeID))
            ' userID is a String and goes out as given.
            listPara.Add(New SqlParamValueEntity("@UserID", userID))
            table = GetTableForReport("SELECT_Report_Payroll", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Yearly, by salary type.
    ''' </summary>
    Public Shared Function TableRpt_PayVacation(ByVal year As Integer, ByVal salaryTypeID As Integer) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' Two entries: @Year and @SalaryTypeID.
            listPara.Add(New SqlParamValueEntity("@Year", year))
            listPara.Add(New SqlParamValueEntity("@SalaryTypeID", salaryTypeID))
            table = GetTableForReport("SELECT_Report_PayVacation", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Yearly, by salary type.
    ''' </summary>
    Public Shared Function TableRpt_TetBonus(ByVal year As Integer, ByVal salaryTypeID As Integer) As DataTable
        Try

            Dim table As New DataTable
            Dim listPara As New ArrayList
            ' Two entries with the same names as TableRpt_PayVacation, sent to a different query.
            listPara.Add(New SqlParamValueEntity("@Year", year))
            listPara.Add(New SqlParamValueEntity("@SalaryTypeID", salaryTypeID))
            table = GetTableForReport("SELECT_Report_TetBonus", listPara)
            Return table
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#End Region

End Class
