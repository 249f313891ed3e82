''' <summary>
''' Cash, bank and general vouchers. May 2024 holds receipts R1 (0011/0524) and R2 (0012/0524,
''' made by voucher E7) and expense P1 (0001/0524, with VAT); April holds receipt R0.
''' </summary>
Public Class OtherTransTests
    ''' <summary>
    ''' A new instance is made for each test, so this runs first every time. Config is emptied too,
    ''' so the voucher-number setting saved in one test cannot change the numbers another test
    ''' expects.
    ''' </summary>
    Public Sub New()
        Database.Empty("OtherTransType", "OtherTrans", "OtherTransDetail", "OtherTransVatInvoice", "Config")
        ' Types 1 and 2 are the ones the list, search and number calls filter on.
        OtherTransTypeBus.AddNew(New OtherTransTypeEntity With {.ID = 1, .Name = "Receipt"})
        OtherTransTypeBus.AddNew(New OtherTransTypeEntity With {.ID = 2, .Name = "Expense"})
        ' R0 lies in the month before the others, so month filters exclude it and the period test
        ' can start on its day. R2 carries AppVoucherID "E7", which marks it as made by another
        ' voucher. P1 has a time of day, which shows that day-based filters ignore the time.
        Voucher("R0", 1, "0040/0424", #4/30/2024#, "Ms Binh", "April sale", Nothing, 300000, "1111", "131")
        Voucher("R1", 1, "0011/0524", #5/3/2024#, "Mr An", "Sale proceeds", Nothing, 1500000, "1111", "131")
        Voucher("R2", 1, "0012/0524", #5/31/2024#, "Ms Binh", "Deposit", "E7", 200000, "1111", "3388")
        Voucher("P1", 2, "0001/0524", #5/15/2024 10:30:00 AM#, "Power Co", "Electricity", Nothing, 800000, "6427", "1111")
        ' Voucher has already created R1a. Update adds a description and the credit detail "C01"
        ' that the sum and search tests rely on. Save on the existing P1a gives it tax account
        ' "1331" and tax of 80,000.
        OtherTransDetailBus.Update(New OtherTransDetailEntity With {.ID = "R1a", .OtherTransID = "R1", .Description = "cash from An",
                                   .Amount = 1500000, .DebitAccount = "1111", .CreditAccount = "131", .CreditDetail1 = "C01"})
        OtherTransDetailBus.Save(New OtherTransDetailEntity With {.ID = "P1a", .OtherTransID = "P1", .Amount = 800000,
                                 .DebitAccount = "6427", .CreditAccount = "1111", .TaxAccount = "1331", .TaxAmount = 80000})
    End Sub

    ''' <summary>
    ''' Adds a voucher header and a single line whose ID is the voucher ID plus "a", carrying the
    ''' amount and both accounts.
    ''' </summary>
    Private Shared Sub Voucher(ByVal id As String, ByVal type As Integer, ByVal number As String, ByVal day As Date, ByVal objectName As String,
                               ByVal description As String, ByVal appVoucherID As String, ByVal amount As Double, ByVal debit As String, ByVal credit As String)
        OtherTransBus.AddNew(New OtherTransEntity With {.ID = id, .TransTypeID = type, .Number = number, .[Date] = day,
                             .ObjectName = objectName, .Description = description, .AppVoucherID = appVoucherID})
        OtherTransDetailBus.AddNew(New OtherTransDetailEntity With {.ID = id & "a", .OtherTransID = id, .Amount = amount,
                                   .DebitAccount = debit, .CreditAccount = credit})
    End Sub

    ''' <summary>
    ''' Joins the ID column in row order, so assertions also fix the order; an empty table gives "".
    ''' </summary>
    Private Shared Function IDs(ByVal table As DataTable) As String
        Return String.Join(",", table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("ID"))))
    End Function

    ''' <summary>
    ''' Overload for calls that return an ArrayList of voucher entities rather than a DataTable.
    ''' </summary>
    Private Shared Function IDs(ByVal list As ArrayList) As String
        Return String.Join(",", list.Cast(Of OtherTransEntity)().Select(Function(e) e.ID))
    End Function

    <Fact>
    Public Sub TransactionTypes()
        ' Update renames type 2; Save adds type 3 because that ID is new.
        OtherTransTypeBus.Update(New OtherTransTypeEntity With {.ID = 2, .Name = "Payment"})
        OtherTransTypeBus.Save(New OtherTransTypeEntity With {.ID = 3, .Name = "Bank"})
        Assert.Equal("Payment", OtherTransTypeBus.GetItemByKey(2).Name)
        Assert.Equal(3, CInt(OtherTransTypeBus.GetItemByName("Bank").ID))
        ' Takes a comma-separated ID list and tolerates the space after the comma, so types 1 and
        ' 3 are both found.
        Assert.Equal(2, OtherTransTypeBus.ListInStrID("1, 3").Count)
        Assert.True(OtherTransTypeBus.isExist(1))
        ' After type 1 is deleted, a lookup of it gives Nothing and two types remain.
        OtherTransTypeBus.Delete(New OtherTransTypeEntity With {.ID = 1})
        Assert.Null(OtherTransTypeBus.GetItemByKey(1))
        Assert.Equal(2, OtherTransTypeBus.GetListArr().Count)
        Assert.Equal("OtherTransType", OtherTransTypeBus.GetListTable().TableName)
    End Sub

    <Fact>
    Public Sub VouchersAreWrittenListedAndDeletedWithTheirLines()
        ' Update changes R1's description in place. Save adds B1, a type 3 voucher in the
        ' following month.
        OtherTransBus.Update(New OtherTransEntity With {.ID = "R1", .TransTypeID = 1, .Number = "0011/0524", .[Date] = #5/3/2024#, .Description = "Paid"})
        OtherTransBus.Save(New OtherTransEntity With {.ID = "B1", .TransTypeID = 3, .Number = "0001/0624", .[Date] = #6/1/2024#})
        Assert.Equal("Paid", OtherTransBus.GetItemByKey("R1").Description)
        ' TotalAmount is filled from R1's line, 1,500,000.
        Assert.Equal(1500000, CDbl(OtherTransBus.GetListTable().Select("ID = 'R1'")(0)("TotalAmount")))
        ' The order follows the voucher dates, not the order of insertion: P1 was added after R2
        ' but falls earlier in the month.
        Assert.Equal("R0,R1,P1,R2,B1", IDs(OtherTransBus.GetListArr()))
        Assert.Equal("R2", OtherTransBus.GetItemByAppVoucherID("E7").ID)
        ' Only type 1 in month 5 is listed: R0 is in another month and P1 is type 2.
        Assert.Equal("R1,R2", IDs(OtherTransBus.ListByTransTypeID_Month_Year(1, 5, 2024)))
        Assert.Equal("R1,P1,R2", IDs(OtherTransBus.ListByStrTransTypeID_Month_Year("1,2", 5, 2024)))
        ' Only vouchers with an AppVoucherID count as made by another voucher, so only R2 is
        ' listed, and month 4 has none.
        Assert.Equal("R2", IDs(OtherTransBus.ListByTransTypeID_Month_Year_Autogeny(1, 5, 2024)))
        Assert.False(OtherTransBus.IsAutoGenyVoucher(1, 4, 2024))
        Assert.Equal("R2", IDs(OtherTransBus.ListByTransTypeID_Date(1, #5/31/2024#)))

        ' Deleting R1 also removes its line. Four vouchers remain: R0, P1, R2 and B1.
        OtherTransBus.Delete(New OtherTransEntity With {.ID = "R1"})
        Assert.False(OtherTransBus.isExist("R1"))
        Assert.True(OtherTransBus.isExist("R2"))
        Assert.Equal(0, OtherTransDetailBus.ListByOtherTransID("R1").Rows.Count)
        Assert.Equal(4, OtherTransBus.GetListHash().Count)
    End Sub

    <Fact>
    Public Sub AnInactiveVoucherLeavesTheActiveLists()
        ' Status 0 takes R2 out of both active lists, leaving three vouchers.
        OtherTransBus.UpdateStatus("R2", 0)
        Assert.Equal(0, CInt(OtherTransBus.GetItemByKey("R2").Status))
        Assert.Equal("R0,R1,P1", IDs(OtherTransBus.GetArrListActive()))
        Assert.Equal(3, OtherTransBus.GetTableListActive().Rows.Count)
    End Sub

    <Fact>
    Public Sub NewVoucherNumbersAndNumbersInUse()
        ' The next number is the highest count in the type and month plus one. 0012 gives 0013,
        ' and type 2's 0001 gives 0002. A month with no vouchers starts at 0001 with its own
        ' month-year suffix.
        Assert.Equal("0013/0524", OtherTransBus.GetNewNumberOtherTrans(1, 5, 2024))
        Assert.Equal("0002/0524", OtherTransBus.GetNewNumberOtherTrans(2, 5, 2024))
        Assert.Equal("0001/0624", OtherTransBus.GetNewNumberOtherTrans(1, 6, 2024))
        ' With this setting at "0", the suffix is left off and only the count is returned. The
        ' constructor empties Config, which keeps the setting from reaching other tests.
        ConfigBus.Save(New ConfigEntity With {.Name = DataAccessTier.GlobalsConfig.sVoucherTypeOne, .Value = "0"})
        Assert.Equal("0013", OtherTransBus.GetNewNumberOtherTrans(1, 5, 2024))
        Assert.Equal("0001", OtherTransBus.GetNewNumberOtherTrans(2, 6, 2024))

        ' Number checks are per type.
        Assert.True(OtherTransBus.IsExistNumber(1, "0012/0524"))
        Assert.False(OtherTransBus.IsExistNumber(2, "0012/0524"))
    End Sub

    <Fact>
    Public Sub PeriodTakesBothEndDays()
        ' Both end days count: R1 falls on the start day, and P1 falls on the end day despite its
        ' time of day.
        Assert.Equal("R1,P1", IDs(OtherTransBus.ListInTimePeriod(#5/3/2024#, #5/15/2024#)))
        Assert.Equal("Entity", OtherTransBus.ListInTimePeriod(#5/3/2024#, #5/15/2024#).TableName)
        ' The ID column of this table holds the voucher IDs R0 and R1, not the line IDs R0a and
        ' R1a.
        Dim forDetails As DataTable = OtherTransDetailBus.ListInTimePeriod(#4/30/2024#, #5/3/2024#)
        Assert.Equal("R0,R1", IDs(forDetails))
        Assert.Equal("OtherTransDetail", forDetails.TableName)
        ' The fixture holds no VAT invoices, so only the name of the returned table is checked.
        Assert.Equal("OtherTransVatInvoice", OtherTransVatInvoiceBus.ListInTimePeriod(#6/1/2024#, #6/30/2024#).TableName)
    End Sub

    <Fact>
    Public Sub SearchesLookInTheTypesOfOneMonth()
        ' Searches take a comma-separated list of types plus a month and year. R2's number is not
        ' found under type 2 alone.
        Assert.Equal("R2", IDs(OtherTransBus.SearchByNumber("1,2", 5, 2024, "0012")))
        Assert.Equal("", IDs(OtherTransBus.SearchByNumber("2", 5, 2024, "0012")))
        ' The date search matches P1 by day, ignoring its time.
        Assert.Equal("P1", IDs(OtherTransBus.SearchByDate("1,2", 5, 2024, #5/15/2024#)))
        Assert.Equal("R2", IDs(OtherTransBus.SearchByObjectName("1", 5, 2024, "Binh")))
        Assert.Equal("R1", IDs(OtherTransBus.SearchByTotalAmount("1,2", 5, 2024, "1500000")))
        ' Matches P1a's 800,000, the amount left by the constructor's Save.
        Assert.Equal("P1", IDs(OtherTransBus.SearchByDetailAmount("1,2", 5, 2024, "800000")))
        Assert.Equal("R2", IDs(OtherTransBus.SearchByDescription("1", 5, 2024, "Deposit")))
        ' "cash" comes from the description the constructor gave to R1a.
        Assert.Equal("R1", IDs(OtherTransBus.SearchByDetailDescription("1", 5, 2024, "cash")))
        ' Month 4 narrows the search to R0.
        Assert.Equal("R0", IDs(OtherTransBus.SearchAll("1", 4, 2024, "Binh")))
        Assert.Equal("R1", IDs(OtherTransBus.SearchAll("1,2", 5, 2024, "cash")))
    End Sub

    <Fact>
    Public Sub PostingLinesAndTheirSums()
        ' A second P1 line makes the debit sum on "6427" 800,000 + 50,000 = 850,000 and the tax
        ' sum on "1331" 80,000 + 5,000 = 85,000. "" and Nothing filter alike.
        OtherTransDetailBus.AddNew(New OtherTransDetailEntity With {.ID = "P1b", .OtherTransID = "P1", .Amount = 50000,
                                   .DebitAccount = "6427", .CreditAccount = "1111", .TaxAccount = "1331", .TaxAmount = 5000})
        Assert.Equal(850000, OtherTransDetailBus.GetSumDebitAmount("P1", "6427", Nothing, Nothing))
        Assert.Equal(85000, OtherTransDetailBus.GetSumTaxAmount("P1", "1331", "", ""))
        ' R1a's credit detail is "C01", so the filter "C01" finds 1,500,000 while Nothing finds 0.
        ' Nothing matches only lines with no detail.
        Assert.Equal(1500000, OtherTransDetailBus.GetSumCreditAmount("R1", "131", "C01", Nothing))
        Assert.Equal(0, OtherTransDetailBus.GetSumCreditAmount("R1", "131", Nothing, Nothing))
        Assert.Equal("C01", OtherTransDetailBus.GetItemByKey("R1a").CreditDetail1)
        Assert.Equal(2, OtherTransDetailBus.ListByOtherTransID("P1").Rows.Count)
        Assert.True(OtherTransDetailBus.isExist("P1b"))

        ' Deleting P1b and R0's lines leaves R1a, R2a and P1a.
        OtherTransDetailBus.Delete(New OtherTransDetailEntity With {.ID = "P1b"})
        OtherTransDetailBus.DeleteByOtherTransID("R0")
        Assert.Null(OtherTransDetailBus.GetItemByKey("P1b"))
        Assert.Equal(3, OtherTransDetailBus.GetListArr().Count)
        Assert.Equal("OtherTransDetail", OtherTransDetailBus.GetListTable().TableName)
    End Sub

    <Fact>
    Public Sub VatInvoicesOfAVoucher()
        ' V1 and V2 belong to P1, and V3 goes to R1 through Save. Update then rewrites V2's
        ' invoice number in place.
        OtherTransVatInvoiceBus.AddNew(New OtherTransVatInvoiceEntity With {.ID = "V1", .OtherTransID = "P1", .InvoiceNumber = "0000123", .Amount = 800000, .TaxRate = 10, .TaxAmount = 80000})
        OtherTransVatInvoiceBus.AddNew(New OtherTransVatInvoiceEntity With {.ID = "V2", .OtherTransID = "P1", .InvoiceNumber = "0000124"})
        OtherTransVatInvoiceBus.Save(New OtherTransVatInvoiceEntity With {.ID = "V3", .OtherTransID = "R1", .InvoiceNumber = "0000007"})
        OtherTransVatInvoiceBus.Update(New OtherTransVatInvoiceEntity With {.ID = "V2", .OtherTransID = "P1", .InvoiceNumber = "0000125", .TaxAmount = 500})
        Assert.Equal("0000125", OtherTransVatInvoiceBus.GetItemByKey("V2").InvoiceNumber)
        Assert.Equal("V1,V2", IDs(OtherTransVatInvoiceBus.ListByOtherTransID("P1")))
        ' Deleting V1 and every invoice of R1 leaves only V2.
        OtherTransVatInvoiceBus.Delete(New OtherTransVatInvoiceEntity With {.ID = "V1"})
        OtherTransVatInvoiceBus.DeleteByOtherTransID("R1")
        Assert.False(OtherTransVatInvoiceBus.isExist("V3"))
        Assert.Equal(1, OtherTransVatInvoiceBus.GetListArr().Count)
        Assert.Equal("OtherTransVatInvoice", OtherTransVatInvoiceBus.GetListTable().TableName)
    End Sub

    <Fact>
    Public Sub VatOnAReceiptPostsFromTheTaxAccountToTheLinesDebitAccount()
        ' R9 is the only voucher whose line sets ConvertedAmount and TaxConvertedAmount, and the
        ' expected balances below match its figures alone.
        OtherTransBus.AddNew(New OtherTransEntity With {.ID = "R9", .TransTypeID = 1, .Number = "0001/0639", .[Date] = #6/10/2039#})
        OtherTransDetailBus.AddNew(New OtherTransDetailEntity With {.ID = "R9a", .OtherTransID = "R9", .Amount = 1000000, .ConvertedAmount = 1000000,
                                   .DebitAccount = "1111", .CreditAccount = "5113", .TaxAccount = "33311", .TaxAmount = 100000, .TaxConvertedAmount = 100000})
        ' "1111" receives the line's 1,000,000 plus the tax of 100,000, giving 1,100,000. "5113"
        ' and "33311" show their credits of 1,000,000 and 100,000 as negatives.
        Assert.Equal("1100000.00/-1000000.00/-100000.00", String.Join("/", {"1111", "5113", "33311"}.Select(
            Function(a) GlobalBus.getBalanceObjectByString(a, Nothing, Nothing, Nothing, #6/30/2039#))))
    End Sub
End Class
