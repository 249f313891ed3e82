''' <summary>
''' Voucher printouts, cash and bank books, journals, ledgers and the trial balance, in 2033, a
''' year no other test class uses. 2033 opens with cash 1111 at 1000, 1112 at 100 USD (2500) and
''' receivable 131 at 400 (C1 owes 500, C2 is owed 100). January takes a cash sale of 400 (V0);
''' February collects 300 from C1 (V1), sells for 10 USD (250) in cash (V2), takes 700 into bank
''' B1 (V3) and pays an expense of 200 in cash (V4).
''' </summary>
Public Class ReportBookTests
    ''' <summary>
    ''' The constructor runs once per test, so each test starts with these tables emptied. It then
    ''' reseeds the accounts, the opening balances and the five vouchers.
    ''' </summary>
    Public Sub New()
        Database.Empty("OtherTrans", "OtherTransDetail", "AccBalance", "AccDt1Balance", "Account", "Config",
                       "A1_Export", "ExportDetail", "Import", "ImportDetail", "ImportCost", "Invoice", "Invoice_expdt",
                       "FreeInvoice", "FreeInvoiceDetail", "tbl_Detail1")
        ' Each pair is an account and its parent, with "" for a top account. 111 holds 1111 and
        ' 1112, 112 holds 1121, and 131, 511 and 642 stand alone.
        For Each account As String() In {({"111", ""}), ({"1111", "111"}), ({"1112", "111"}), ({"112", ""}), ({"1121", "112"}),
                                         ({"131", ""}), ({"511", ""}), ({"642", ""})}
            AccountBus.AddNew(New AccountEntity With {.ID = account(0), .Name = "A" & account(0), .ParentID = account(1)})
        Next
        AccBalanceBus.AddNew(New AccBalanceEntity With {.AccountID = "1111", .CurrencyID = "VND", .Year = 2033, .OpenDebitVND = 1000, .OpenDebitCurrency = 1000})
        ' USD cash carries 100 in currency and 2500 converted, so currency books read 100 where
        ' the VND books read 2500.
        AccBalanceBus.AddNew(New AccBalanceEntity With {.AccountID = "1112", .CurrencyID = "USD", .Year = 2033, .OpenDebitVND = 2500, .OpenDebitCurrency = 100})
        AccBalanceBus.AddNew(New AccBalanceEntity With {.AccountID = "131", .CurrencyID = "VND", .Year = 2033, .OpenDebitVND = 400, .OpenDebitCurrency = 400})
        ' The opening of 131 by object: C1 has a debit of 500 and C2 a credit of 100, netting to
        ' the account's 400.
        AccDt1BalanceBus.AddNew(New AccDt1BalanceEntity With {.AccountID = "131", .Detail1ID = "C1", .CurrencyID = "VND", .Year = 2033, .OpenDebitVND = 500, .OpenDebitCurrency = 500})
        AccDt1BalanceBus.AddNew(New AccDt1BalanceEntity With {.AccountID = "131", .Detail1ID = "C2", .CurrencyID = "VND", .Year = 2033, .OpenCreditVND = 100, .OpenCreditCurrency = 100})
        Voucher("V0", #1/10/2033#, "VND", 400, 400, "1111", Nothing, "511", Nothing)
        Voucher("V1", #2/5/2033#, "VND", 300, 300, "1111", Nothing, "131", "C1")
        Voucher("V2", #2/20/2033#, "USD", 10, 250, "1112", Nothing, "511", Nothing)
        ' V3 is dated before V2 though added after it, so reports that sort by date show V1, V3,
        ' V2, V4.
        Voucher("V3", #2/10/2033#, "VND", 700, 700, "1121", "B1", "511", Nothing)
        Voucher("V4", #2/25/2033#, "VND", 200, 200, "642", Nothing, "1111", Nothing)
    End Sub

    ''' <summary>
    ''' Adds a voucher of transaction type 1 with a single detail line keyed by the ID plus "a".
    ''' Amount is in the voucher's currency and converted is its VND value. The Detail1 arguments
    ''' tie either side to an object such as C1 or B1.
    ''' </summary>
    Private Shared Sub Voucher(ByVal id As String, ByVal day As Date, ByVal currency As String, ByVal amount As Double, ByVal converted As Double,
                               ByVal debit As String, ByVal debitDetail1 As String, ByVal credit As String, ByVal creditDetail1 As String)
        OtherTransBus.AddNew(New OtherTransEntity With {.ID = id, .TransTypeID = 1, .Number = id, .[Date] = day, .ObjectName = "Obj " & id, .Description = "Desc " & id})
        OtherTransDetailBus.AddNew(New OtherTransDetailEntity With {.ID = id & "a", .OtherTransID = id, .CurrencyID = currency, .Amount = amount,
                                   .ConvertedAmount = converted, .DebitAccount = debit, .DebitDetail1 = debitDetail1, .CreditAccount = credit,
                                   .CreditDetail1 = creditDetail1})
    End Sub

    ' "book=opening/debit/credit/closing" for each book of the table.
    Private Shared Function Books(ByVal table As DataTable) As String
        ' Rows are grouped by BookID in the order they come. The opening is read from a group's
        ' first row, debit and credit are summed, and the closing is the running balance on its
        ' last row; an empty table gives "".
        Return String.Join(" ", table.Rows.Cast(Of DataRow)().GroupBy(Function(r) CStr(r("BookID"))).Select(
            Function(g) g.Key & "=" & CDbl(g.First()("OpeningBalance")) & "/" & g.Sum(Function(r) CDbl(r("Debit"))) & "/" &
                        g.Sum(Function(r) CDbl(r("Credit"))) & "/" & CDbl(g.Last()("Balance"))))
    End Function

    Private Shared Function Column(ByVal table As DataTable, ByVal name As String) As String
        ' Convert.ToString turns DBNull into an empty string, so a column of five nulls reads
        ' ",,,,".
        Return String.Join(",", table.Rows.Cast(Of DataRow)().Select(Function(r) Convert.ToString(r(name))))
    End Function

    <Fact>
    Public Sub CashAndBankBooksRunFromTheOpeningBalanceThroughThePeriod()
        ' February cash book: the opening 3900 is 1111's 1000 and 1112's 2500 plus January's V0 of
        ' 400. Debits of 550 are V1's 300 and V2's 250, and the credit is V4's 200. The close is
        ' 3900 + 550 − 200 = 4250. V3 goes to bank 1121 and stays out.
        Assert.Equal("111=3900/550/200/4250", Books(ReportBus.TableRpt_CashBook_VND(#2/1/2033#, #2/28/2033#, Nothing)))
        ' In USD only 1112 counts, at its currency amounts: 100 plus V2's 10.
        Assert.Equal("111=100/10/0/110", Books(ReportBus.TableRpt_CashBook_Currency(#2/1/2033#, #2/28/2033#, "USD")))
        Assert.Equal("1111=1400/300/200/1500 1112=2500/250/0/2750", Books(ReportBus.TableRpt_CashDetailBook_VND(#2/1/2033#, #2/28/2033#, Nothing)))
        Assert.Equal("1111=1400/300/200/1500", Books(ReportBus.TableRpt_CashDetailBook_Currency(#2/1/2033#, #2/28/2033#, "VND")))
        ' 1 to 5 January lies before V0, so both accounts show only their opening balance.
        Assert.Equal("1111=1000/0/0/1000 1112=2500/0/0/2500", Books(ReportBus.TableRpt_CashDetailBook_VND(#1/1/2033#, #1/5/2033#, Nothing)))
        ' Bank books are kept by account and object, as in 1121-B1; asking for B2 gives no rows.
        Assert.Equal("1121-B1=0/700/0/700", Books(ReportBus.TableRpt_CashInBank_All(#2/1/2033#, #2/28/2033#, Nothing)))
        Assert.Equal("", Books(ReportBus.TableRpt_CashInBank_Some(#2/1/2033#, #2/28/2033#, "1121-B2", Nothing)))
        ' Receipts are the vouchers that debit cash, V1 and V2; the payment is the one that
        ' credits it, V4.
        Assert.Equal("V1,V2", Column(ReportBus.TableRpt_CashReceiptJournal(#2/1/2033#, #2/28/2033#), "Number"))
        Assert.Equal("V4", Column(ReportBus.TableRpt_CashPaymentsJournal(#2/1/2033#, #2/28/2033#), "Number"))
    End Sub

    <Fact>
    Public Sub JournalsAndLedgersTakeThePostingsOfThePeriod()
        ' Ordered by date, not by the order in which the vouchers were added.
        Assert.Equal("V1,V3,V2,V4", Column(ReportBus.TableRpt_GeneralJournal(#2/1/2033#, #2/28/2033#), "Number"))
        OtherTransDetailBus.AddNew(New OtherTransDetailEntity With {.ID = "V4b", .OtherTransID = "V4", .CurrencyID = "VND", .Amount = 50,
                                   .ConvertedAmount = 50, .DebitAccount = "642", .CreditAccount = "1111"})
        ' V4 now has lines of 200 and 50 on the same accounts, and this journal shows them as one
        ' row of 250.
        Assert.Equal("300,700,250,250", Column(ReportBus.TableRpt_GeneralJournal2(#2/1/2033#, #2/28/2033#), "ConvertedAmount"))
        ' With V4b, 111's credits are 200 + 50 = 250, and the close falls to 3900 + 550 − 250 =
        ' 4200.
        Assert.Equal("111=3900/550/250/4200", Books(ReportBus.TableRpt_GeneralLedger(#2/1/2033#, #2/28/2033#, "111", Nothing)))
        ' Credit balances show as negatives. 511 was credited 400 in January and 250 + 700 = 950
        ' in February, giving −400 and −1350.
        Assert.Equal("1111=1400/300/250/1450 1112=2500/250/0/2750 1121=0/700/0/700 131=400/0/300/100 511=-400/0/950/-1350 642=0/250/0/250",
                     Books(ReportBus.TableRpt_GeneralLedger_All(#2/1/2033#, #2/28/2033#, Nothing)))
        ' With USD only USD postings count: 1112, and the 10 that V2 credits to 511.
        Assert.Equal("1112=100/10/0/110 511=0/0/10/-10", Books(ReportBus.TableRpt_GeneralLedger_All(#2/1/2033#, #2/28/2033#, "USD")))
        ' The accounts are given as one comma-separated string.
        Assert.Equal("131=400/0/300/100 642=0/250/0/250", Books(ReportBus.TableRpt_GeneralLedger_Some(#2/1/2033#, #2/28/2033#, "131, 642", Nothing)))
        ' By object, 131 splits into C1 (500 − 300 = 200) and C2, whose credit opening of 100
        ' shows as −100.
        Assert.Equal("1121-B1=0/700/0/700 131-C1=500/0/300/200 131-C2=-100/0/0/-100",
                     Books(ReportBus.TableRpt_AccountDetailBook_All(#2/1/2033#, #2/28/2033#, Nothing, "en")))
        Assert.Equal("131-C1=500/0/300/200", Books(ReportBus.TableRpt_AccountDetailBook_Some(#2/1/2033#, #2/28/2033#, "131-C1", Nothing, "en")))
    End Sub

    <Fact>
    Public Sub TrialBalanceShowsTopOrAllAccountsNetOrByObjectWithOrWithoutTheYearToDate()
        ' With all three flags off, only top-level accounts appear, each netted to one side, with
        ' no year-to-date figures.
        Dim top As DataTable = ReportBus.TableRpt_TrialBalance(#2/1/2033#, #2/28/2033#, "en", False, False, False)
        Assert.Equal("111,112,131,511,642", Column(top, "AccountID"))
        Assert.Equal("3900,0,400,0,0", Column(top, "OpeningDebit"))
        ' 511 opens with January's credit of 400 and closes at 400 + 950 = 1350.
        Assert.Equal("0,0,0,400,0", Column(top, "OpeningCredit"))
        Assert.Equal("550,700,0,0,200", Column(top, "Debit"))
        Assert.Equal("200,0,300,950,0", Column(top, "Credit"))
        Assert.Equal("4250,700,100,0,200", Column(top, "ClosingDebit"))
        Assert.Equal("0,0,0,1350,0", Column(top, "ClosingCredit"))
        ' The accumulated column stays empty when it is not asked for.
        Assert.Equal(",,,,", Column(top, "AccumulatedDebit"))
        ' With all three flags on, child accounts follow their parents, 131 is shown by object,
        ' and the year-to-date debits are filled in.
        Dim all As DataTable = ReportBus.TableRpt_TrialBalance(#2/1/2033#, #2/28/2033#, "en", True, True, True)
        Assert.Equal("111,1111,1112,112,1121,131,511,642", Column(all, "AccountID"))
        Dim receivable As DataRow = all.Select("AccountID = '131'")(0)
        ' 131 shows C1's 500 in debit and C2's 100 in credit rather than the net 400, and closes
        ' with C1's 200 and C2's 100.
        Assert.Equal("500/100/200/100", String.Join("/", receivable("OpeningDebit"), receivable("OpeningCredit"), receivable("ClosingDebit"), receivable("ClosingCredit")))
        ' Year-to-date debits add January: 111 is 400 + 550 = 950, 1111 is 400 + 300 = 700, and
        ' 642 has only February's 200.
        Assert.Equal("950,700,250,700,700,0,0,200", Column(all, "AccumulatedDebit"))
    End Sub

    <Fact>
    Public Sub TrialBalanceByObjectKeepsWhatNoObjectHoldsInTheAccount()
        ' V5 debits 1121 without an object.
        Voucher("V5", #2/26/2033#, "VND", 70, 70, "1121", Nothing, "511", Nothing)
        Dim bank As DataRow = ReportBus.TableRpt_TrialBalance(#2/1/2033#, #2/28/2033#, "en", True, False, False).Select("AccountID = '112'")(0)
        ' With the first flag set, bank 112 still counts V5's 70, which no object holds, beside
        ' B1's 700: 770.
        Assert.Equal("0/770/0/770", String.Join("/", bank("OpeningDebit"), bank("Debit"), bank("Credit"), bank("ClosingDebit")))
    End Sub

    <Fact>
    Public Sub PrintoutsShowTheVoucherWithItsLinesAndTotals()
        ConfigBus.AddNew(New ConfigEntity With {.Name = "CompanyName", .Value = "Acme"})
        ' FromDateHome takes the second date argument, the start of the period.
        Dim header As DataTable = ReportBus.TableRpt_CompanyInfo(#3/1/2033#, #2/1/2033#, #2/28/2033#)
        Assert.Equal("Acme|" & #2/1/2033#, header.Rows(0)("CompanyName") & "|" & CDate(header.Rows(0)("FromDateHome")))
        OtherTransDetailBus.AddNew(New OtherTransDetailEntity With {.ID = "V4b", .OtherTransID = "V4", .CurrencyID = "VND", .Amount = 50,
                                   .ConvertedAmount = 50, .DebitAccount = "642", .CreditAccount = "1111", .TaxAccount = "1331", .TaxAmount = 5, .TaxConvertedAmount = 5})
        Assert.Equal("200,50", Column(ReportBus.TableRpt_OtherTrans("V4"), "Amount"))
        Assert.Equal("300", Column(ReportBus.TableRpt_Receipt("V1"), "TotalAmount"))
        ' The expense total adds the tax: 200 + 50 + 5 = 255.
        Assert.Equal("255", Column(ReportBus.TableRpt_Expense("V4"), "TotalAmount"))
        ' Tax prints as its own debit line on tax account 1331, after V4's two 642 lines.
        Assert.Equal("642,642,1331", Column(ReportBus.TableRpt_OtherVoucher("V4"), "DebitAccount"))

        ExportBus.AddNew(New ExportEntity With {.ID = "E9", .ExportTypeID = 1, .Number = "E9", .[Date] = #3/2/2033#, .ObjectName = "Buyer"})
        ExportDetailBus.AddNew(New ExportDetailEntity With {.ID = "E9a", .ExportID = "E9", .Quantity = 2, .Price = 50, .Amount = 100, .TaxAmount = 10, .CostAmount = 60})
        ExportDetailBus.AddNew(New ExportDetailEntity With {.ID = "E9b", .ExportID = "E9", .Quantity = 4, .Price = 50, .Amount = 200, .TaxAmount = 20, .CostAmount = 120})
        ImportBus.AddNew(New ImportEntity With {.ID = "I9", .ImportTypeID = 1, .Number = "I9", .[Date] = #3/2/2033#})
        ImportDetailBus.AddNew(New ImportDetailEntity With {.ID = "I9a", .ImportID = "I9", .Quantity = 5, .Amount = 500, .TaxAmount = 50})
        ImportCostBus.AddNew(New ImportCostEntity With {.ID = "I9c", .ImportID = "I9", .Amount = 40, .TaxAmount = 4})
        ' The receipt total is amounts plus tax: 100 + 200 + 10 + 20 = 330.
        Assert.Equal("330", Column(ReportBus.TableRpt_ReceiptFromExport("E9"), "TotalAmount"))
        ' The import expense adds the cost line and its tax: 500 + 50 + 40 + 4 = 594.
        Assert.Equal("594", Column(ReportBus.TableRpt_ExpenseFromImport("I9"), "TotalAmount"))
        Assert.Equal("500", Column(ReportBus.TableRpt_Import("I9"), "ConvertedAmount"))
        Assert.Equal("100,200", Column(ReportBus.TableRpt_Export("E9"), "Amount"))
        ' Cost price per unit is cost over quantity: 60 / 2 = 30 and 120 / 4 = 30.
        Assert.Equal("30/60,30/120", String.Join(",", ReportBus.TableRpt_ExportCost("E9").Rows.Cast(Of DataRow)().Select(Function(r) r("Price") & "/" & r("Amount"))))

        InvoiceBus.AddNew(New InvoiceEntity With {.ID = "INV9", .Serial = "AA/33", .InvoiceNumber = "0000009", .[Date] = #3/2/2033#})
        Invoice_expdtBus.AddNew(New Invoice_expdtEntity With {.InvoiceID = "INV9", .ExportDetailID = "E9b"})
        FreeInvoiceBus.AddNew(New FreeInvoiceEntity With {.ID = "F9", .Serial = "BB/33", .[Date] = #3/3/2033#})
        FreeInvoiceDetailBus.AddNew(New FreeInvoiceDetailEntity With {.ID = "F9a", .FreeInvoiceID = "F9", .Description = "Service", .Amount = 70})
        ' The invoice holds only the export line linked to it, E9b at 200.
        Assert.Equal("200", Column(ReportBus.TableRpt_Invoice("INV9"), "Amount"))
        ' In the print preview, both lines of E9 come under the given serial.
        Assert.Equal("AA/33:100,AA/33:200", String.Join(",", ReportBus.TableRpt_InvoiceViewPrint("E9", "AA/33", "0000010").Rows.Cast(Of DataRow)().Select(Function(r) r("Serial") & ":" & r("Amount"))))
        ' A free invoice line's description serves as its product name.
        Assert.Equal("Service", Column(ReportBus.TableRpt_Invoice_P("FreeInvoice", "F9"), "ProductName"))

        ' One row per seeded account: eight.
        Assert.Equal(8, ReportBus.TableRpt_Account().Rows.Count)
        Detail1Bus.AddNew(New Detail1Entity With {.ID = "C1", .Name = "Alpha", .ObjectGroupID = 7})
        Detail1Bus.AddNew(New Detail1Entity With {.ID = "C2", .Name = "Beta", .ObjectGroupID = 8})
        ' Objects are chosen by group, and group 7 holds only C1.
        Assert.Equal("C1", Column(ReportBus.TableRpt_Detail1(7), "ID"))
    End Sub

    <Fact>
    Public Sub VoucherSearchMeetsAllOrAnyOfTheCriteriaGiven()
        ' Combines an amount above 250 with an account LIKE "111"; the last two dates bound the
        ' search to February.
        Dim search = Function(andOr As String) Column(ReportBus.TableRpt_ResultQueryData("Amount", ">", 250, "LIKE", "111", "", "", "", "", "", "", "", "", "", "",
                                                     "", "", "", "", "", "", "", #2/1/2033#, andOr, #2/1/2033#, #2/28/2033#), "ID")
        ' With AND only V1 meets both tests: 300 and debit account 1111. V2's amount is 10 in USD,
        ' and V4's 1111 is on the credit side.
        Assert.Equal("V1", search("AND"))
        ' With OR, V3 qualifies on its 700 and V2 on its debit account 1112; V4 meets neither.
        Assert.Equal("V1,V3,V2", search("OR"))
        ' With no criteria, every February voucher comes back in date order.
        Assert.Equal("V1,V3,V2,V4", Column(ReportBus.TableRpt_ResultQueryData("Amount", "", 0, "", "", "", "", "", "", "", "", "", "", "", "",
                                                                             "", "", "", "", "", "", "", #2/1/2033#, "AND", #2/1/2033#, #2/28/2033#), "ID"))
    End Sub
End Class
