''' <summary>
''' Object, debt, loan, purchase, sale and VAT reports, all in 2037, a year no other test class
''' uses. Customer K1 opens 2037 owing 1000 on 131 and buys for 500 in January; in February it pays
''' 300 and is owed 50 on 331, K2 buys for 200 and for 100 USD (2400), and bank B1 lends 1000 on
''' loan L1 (341). In March K7 buys 4 of G7 for 800 (VAT 80, cost 400) and returns 1; G7 is bought
''' from V7 for 1000 (VAT 100).
''' </summary>
Public Class ReportDebtTests
    Public Sub New()
        Database.Empty("tbl_Detail1", "AccBalance", "AccDt1Balance", "AccDt1Dt2Balance", "OtherTrans", "OtherTransDetail",
                       "OtherTransVatInvoice", "Product", "Invoice", "Import", "ImportDetail", "ImportCost", "ImportTax",
                       "A1_Export", "ExportDetail", "Table_Sys_SaleReturn", "SaleReturnDetail")
        Detail1Bus.AddNew(New Detail1Entity With {.ID = "K1", .Name = "Khanh Linh"})
        AccDt1BalanceBus.AddNew(New AccDt1BalanceEntity With {.AccountID = "131", .Detail1ID = "K1", .CurrencyID = "VND", .Year = 2037,
                                .OpenDebitVND = 1000, .OpenDebitCurrency = 1000})
        Voucher("V1", #1/10/2037#, "VND", 500, 500, "131", "K1", Nothing, "5111", Nothing)
        ' V2 is K1's payment: it credits 131-K1 by 300, so K1's February balance on 131 goes from
        ' 1500 to 1200.
        Voucher("V2", #2/5/2037#, "VND", 300, 300, "1111", Nothing, Nothing, "131", "K1")
        Voucher("V3", #2/20/2037#, "VND", 200, 200, "131", "K2", Nothing, "5111", Nothing)
        ' The one foreign-currency line: Amount 100 is in USD and ConvertedAmount 2400 in VND.
        ' Reports given "USD" show the 100, the others the 2400, which is why K2's running balance
        ' on 131 is 200 and then 2600.
        Voucher("V4", #2/25/2037#, "USD", 100, 2400, "131", "K2", Nothing, "5111", Nothing)
        ' V5 is the only voucher with a second-level object, loan L1 under bank B1, which the
        ' Detail2 and loan books key on. Being a credit, it gives 341-B1 a balance of -1000, debit
        ' minus credit.
        Voucher("V5", #2/10/2037#, "VND", 1000, 1000, "1121", Nothing, Nothing, "341", "B1", "L1")
        ' V6 credits K1 on 331, a second account for the same object, so books by object follow K1
        ' across 131 and 331.
        Voucher("V6", #2/12/2037#, "VND", 50, 50, "1561", Nothing, Nothing, "331", "K1")
    End Sub

    ''' <summary>
    ''' Each voucher is one header and exactly one detail line, whose ID is the voucher ID plus "a".
    ''' Number equals the ID, so the voucher numbers seen in reports are V1 to V7. Either object may
    ''' be Nothing.
    ''' </summary>
    Private Shared Sub Voucher(ByVal id As String, ByVal day As Date, ByVal currency As String, ByVal amount As Double, ByVal converted As Double,
                               ByVal debit As String, ByVal debitDetail1 As String, ByVal debitDetail2 As String, ByVal credit As String,
                               ByVal creditDetail1 As String, Optional ByVal creditDetail2 As String = Nothing)
        OtherTransBus.AddNew(New OtherTransEntity With {.ID = id, .TransTypeID = 1, .Number = id, .[Date] = day})
        OtherTransDetailBus.AddNew(New OtherTransDetailEntity With {.ID = id & "a", .OtherTransID = id, .CurrencyID = currency,
                                   .Amount = amount, .ConvertedAmount = converted, .DebitAccount = debit, .DebitDetail1 = debitDetail1,
                                   .DebitDetail2 = debitDetail2, .CreditAccount = credit, .CreditDetail1 = creditDetail1, .CreditDetail2 = creditDetail2})
    End Sub

    ' "key:value" for each row, the key the non-empty cells of the key columns joined by '-'.
    Private Shared Function Figures(ByVal table As DataTable, ByVal value As String, ParamArray keys() As String) As String
        ' Rows are joined in the table's own order, so each assertion also pins the report's row
        ' order. A row with AccountID 131, Detail1ID K1 and Balance 1200 gives "131-K1:1200". The
        ' value cell must hold a number, since CDbl of DBNull throws.
        Return String.Join(" ", table.Rows.Cast(Of DataRow)().Select(Function(r) String.Join("-",
            keys.Where(Function(k) Not IsDBNull(r(k))).Select(Function(k) CStr(r(k)))) & ":" & CDbl(r(value))))
    End Function

    <Fact>
    Public Sub DetailBooksListThePeriodsEntriesOfEachKeyWithTheBalanceAfterEach()
        ' Passing Nothing as the currency takes every line at its VND amount. Rows are ordered by
        ' account and then object, each with the balance after that entry.
        Dim book As DataTable = ReportBus.TableRpt_Detail1Book_AccDt1_All(#2/1/2037#, #2/28/2037#, Nothing, "en")
        Assert.Equal("131-K1:1200 131-K2:200 131-K2:2600 331-K1:-50 341-B1:-1000", Figures(book, "Balance", "AccountID", "Detail1ID"))
        Assert.Equal("Khanh Linh", book.Rows(0)("Detail1Name"))
        Assert.Equal(1500, CDbl(book.Rows(0)("OpeningDebit")))
        ' With "USD" only V4 is kept, at its currency amount of 100 rather than 2400.
        Assert.Equal("131-K2:100", Figures(ReportBus.TableRpt_Detail1Book_AccDt1_All(#2/1/2037#, #2/28/2037#, "USD", "en"),
                                           "Balance", "AccountID", "Detail1ID"))
        ' The key shows only "K1", so AccountID is empty in this book. The balance runs across
        ' K1's accounts by date: 1500 - 300 (131, 5 February) = 1200, then 1200 - 50 (331, 12
        ' February) = 1150.
        Assert.Equal("K1:1200 K1:1150", Figures(ReportBus.TableRpt_Detail1Book_Dt1_Some(#2/1/2037#, #2/28/2037#, "K1", Nothing, "en"),
                                                "Balance", "AccountID", "Detail1ID"))
        ' The filter "131-K2" is an account-object key, and Debit is in VND: 200 from V3 and 2400
        ' from V4.
        Assert.Equal("131-K2:200 131-K2:2400", Figures(ReportBus.TableRpt_DebtComparing_Some(#2/1/2037#, #2/28/2037#, "131-K2", Nothing, "en"),
                                                       "Debit", "AccountID", "Detail1ID"))
        ' "33" selects accounts by prefix and so matches 331.
        Assert.Equal("331-K1:-50", Figures(ReportBus.TableRpt_CreditDebitDetailBook_Some(#2/1/2037#, #2/28/2037#, "33", Nothing, "en"),
                                           "Balance", "AccountID", "Detail1ID"))
        ' A three-part account-object-loan key selects the V5 line, whose credit is 1000.
        Assert.Equal("341-B1-L1:1000", Figures(ReportBus.TableRpt_Detail2Book_AccDt1Dt2_Some(#2/1/2037#, #2/28/2037#, "341-B1-L1", Nothing, "en"),
                                               "Credit", "AccountID", "Detail1ID", "Detail2ID"))
        Assert.Equal("L1:-1000", Figures(ReportBus.TableRpt_Detail2Book_Dt2_All(#2/1/2037#, #2/28/2037#, Nothing, "en"),
                                         "Balance", "Detail2ID"))
        ' Over the whole year the loan closes with a credit of 1000, from V5 alone.
        Assert.Equal("341-B1-L1:1000", Figures(ReportBus.TableRpt_LoanDetailBook_All(#1/1/2037#, #12/31/2037#, Nothing, "en"),
                                               "ClosingCredit", "AccountID", "Detail1ID", "Detail2ID"))
    End Sub

    <Fact>
    Public Sub SummariesGiveOpeningPeriodAndClosingFiguresByKeyObjectOrAccount()
        ' Worked figures for 131: opening 1000 + 500 = 1500, February debits 200 + 2400 = 2600,
        ' closing 1500 + 2600 - 300 = 3800. Accounts 331 and 341 have only credits, so their debit
        ' columns are 0.
        Dim byAccount As DataTable = ReportBus.TableRpt_SummaryBook_Acc_All(#2/1/2037#, #2/28/2037#, Nothing, "en")
        Assert.Equal("131:1500 331:0 341:0", Figures(byAccount, "OpeningDebit", "AccountID"))
        Assert.Equal("131:2600 331:0 341:0", Figures(byAccount, "Debit", "AccountID"))
        Assert.Equal("131:3800 331:0 341:0", Figures(byAccount, "ClosingDebit", "AccountID"))
        ' K1's February credits are 300 on 131 plus 50 on 331, which is 350, and its closing debit
        ' is 1500 - 350 = 1150.
        Dim byObject As DataTable = ReportBus.TableRpt_SummaryBook_Detail_Dt1_Some(#2/1/2037#, #2/28/2037#, "K1", Nothing, "en")
        Assert.Equal("K1:350", Figures(byObject, "Credit", "AccountID", "Detail1ID"))
        Assert.Equal("K1:1150", Figures(byObject, "ClosingDebit", "AccountID", "Detail1ID"))
        Assert.Equal("131-K1:1200 131-K2:2600", Figures(ReportBus.TableRpt_CreditDebitSummaryBook_Some(#2/1/2037#, #2/28/2037#, "131", Nothing, "en"),
                                                        "ClosingDebit", "AccountID", "Detail1ID"))
        ' The prefix "11" takes the cash and bank accounts: 1111 with V2's 300 and 1121 with V5's
        ' 1000.
        Assert.Equal("1111:300 1121:1000", Figures(ReportBus.TableRpt_OtherSummaryBook_Some(#2/1/2037#, #2/28/2037#, "11"), "Debit", "AccountID"))
    End Sub

    <Fact>
    Public Sub AnEmptyObjectIsNoObject()
        Voucher("V7", #2/15/2037#, "VND", 40, 40, "1111", "", "", "711", "", "")
        Assert.Equal("131-K1 131-K2 131-K2 331-K1 341-B1", String.Join(" ", ReportBus.TableRpt_Detail1Book_AccDt1_All(
            #2/1/2037#, #2/28/2037#, Nothing, "en").Rows.Cast(Of DataRow)().Select(Function(r) r("AccountID") & "-" & r("Detail1ID"))))
        Assert.Equal("B1:0 K1:1500 K2:0", Figures(ReportBus.TableRpt_SummaryBook_Detail_Dt1_All(#2/1/2037#, #2/28/2037#, Nothing, "en"),
                                                  "OpeningDebit", "Detail1ID"))
    End Sub

    <Fact>
    Public Sub OverdueDebtsLayTheBalanceOnTheLatestDebitsAndPaymentBooksPickTheirCurrency()
        ' K1's balance of 1200 on 28 February is laid on its latest debits first: V1's 500 in
        ' full, then 700 of the opening 1000. The opening part comes first, and its 58 days run
        ' from 1 January to 28 February (30 + 28). K2's two debits are both still unpaid.
        Dim overdue As DataTable = ReportBus.TableRpt_OverdueDebt_Some(#2/28/2037#, "131", Nothing)
        Assert.Equal("K1:700 K1:500 K2:200 K2:2400", Figures(overdue, "Outstanding", "Detail1ID"))
        Assert.Equal(58, CInt(overdue.Rows(0)("Days")))
        ' Although "USD" is passed, this book still lists both K2 lines at their VND amounts.
        Assert.Equal("131-K2:200 131-K2:2400", Figures(ReportBus.TableRpt_PaymentDetailBook_Some(#2/1/2037#, #2/28/2037#, "131-K2", "USD", "en"),
                                                       "Debit", "AccountID", "Detail1ID"))
        ' The currency book keeps only the USD line, giving Debit in USD (100) and DebitConverted
        ' in VND (2400).
        Dim usd As DataTable = ReportBus.TableRpt_PaymentCurrencyBook_Some(#2/1/2037#, #2/28/2037#, "131-K2", "USD", "en")
        Assert.Equal("131-K2:100", Figures(usd, "Debit", "AccountID", "Detail1ID"))
        Assert.Equal("131-K2:2400", Figures(usd, "DebitConverted", "AccountID", "Detail1ID"))
    End Sub

    <Fact>
    Public Sub PurchaseAndSaleBooksAndVatSheetsTakeTheActiveLinesOfThePeriod()
        ProductBus.AddNew(New ProductEntity With {.ID = "G7", .Name = "Cement"})
        ' The purchase invoice (type 1) carries the tax code read by the input VAT sheet. The sale
        ' invoice (type 2) has none.
        InvoiceBus.AddNew(New InvoiceEntity With {.ID = "Q7IN", .InvoiceTypeID = 1, .Serial = "AA/37", .InvoiceNumber = "0000123",
                          .[Date] = #3/3/2037#, .ObjectName = "Vinh Phat", .TaxCode = "0101"})
        InvoiceBus.AddNew(New InvoiceEntity With {.ID = "Q7OUT", .InvoiceTypeID = 2, .Serial = "BB/37", .InvoiceNumber = "0000456",
                          .[Date] = #3/10/2037#, .ObjectName = "Kim Anh"})
        ImportBus.AddNew(New ImportEntity With {.ID = "Q7I", .Number = "N7", .[Date] = #3/3/2037#, .ObjectID = "V7", .InvoiceID = "Q7IN"})
        ImportDetailBus.AddNew(New ImportDetailEntity With {.ID = "Q7Ia", .ImportID = "Q7I", .ProductID = "G7", .Quantity = 10, .Amount = 1000,
                               .TaxAmount = 100, .StockAccount = "1561", .PayableAccount = "331", .PayableDetail1 = "V7", .TaxAccount = "1331"})
        ExportBus.AddNew(New ExportEntity With {.ID = "Q7E", .Number = "X7", .[Date] = #3/10/2037#, .ObjectID = "K7", .InvoiceID = "Q7OUT"})
        ExportDetailBus.AddNew(New ExportDetailEntity With {.ID = "Q7Ea", .ExportID = "Q7E", .ProductID = "G7", .Quantity = 4, .Amount = 800,
                               .TaxAmount = 80, .CostAmount = 400, .ReceivableAccount = "131", .ReceivableDetail1 = "K7", .SaleAccount = "5111",
                               .TaxAccount = "33311", .CostAccount = "632", .StockAccount = "1561"})
        ' The return is tied to export Q7E and takes back 1 unit: amount 200, VAT 20, cost 100.
        SaleReturnBus.AddNew(New SaleReturnEntity With {.ID = "Q7R", .Number = "R7", .[Date] = #3/15/2037#, .ObjectID = "K7", .ExportID = "Q7E"})
        SaleReturnDetailBus.AddNew(New SaleReturnDetailEntity With {.ID = "Q7Ra", .SaleReturnID = "Q7R", .ProductID = "G7", .Quantity = 1,
                                   .Amount = 200, .TaxAmount = 20, .CostAmount = 100, .SaleReturnAccount = "5213", .PayableAccount = "131",
                                   .PayableDetail1 = "K7", .TaxAccount = "33311", .StockAccount = "1561", .CostAccount = "632"})
        Assert.Equal("N7:1000", Figures(ReportBus.TableRpt_PurchaseJournal(#3/1/2037#, #3/31/2037#), "Amount", "Number"))
        Assert.Equal("X7:80", Figures(ReportBus.TableRpt_SaleJournal(#3/1/2037#, #3/31/2037#), "TaxAmount", "Number"))
        ' Returns appear with negative amounts beside the sale, keyed by product and voucher
        ' number.
        Assert.Equal("G7-X7:800 G7-R7:-200", Figures(ReportBus.TableRpt_SaleDetailBook_Some(#3/1/2037#, #3/31/2037#, "G7", "en"),
                                                     "Amount", "GroupID", "Number"))
        Assert.Equal("K7-X7:4 K7-R7:-1", Figures(ReportBus.TableRpt_SaleDetailBook_Customer_All(#3/1/2037#, #3/31/2037#, "en"),
                                                 "Quantity", "GroupID", "Number"))
        ' Profit is net revenue less net cost: (800 - 200) - (400 - 100) = 300.
        Assert.Equal("G7:300", Figures(ReportBus.TableRpt_SaleSummaryBook(#3/1/2037#, #3/31/2037#, "en"), "Profit", "GroupID"))
        Assert.Equal("K7:600", Figures(ReportBus.TableRpt_SaleSummaryBook_Customer(#3/1/2037#, #3/31/2037#, "en"), "Revenue", "GroupID"))
        ' With True the rows carry the tax code but no voucher number, since an empty key cell is
        ' dropped.
        Assert.Equal("0000123-0101:100", Figures(ReportBus.TableRpt_VatSheet_Input(#3/1/2037#, #3/31/2037#, True),
                                                 "TaxAmount", "InvoiceNumber", "TaxCode", "VoucherNumber"))
        Assert.Equal("0000123-N7:10", Figures(ReportBus.TableRpt_VatSheet_Input(#3/1/2037#, #3/31/2037#, False),
                                              "TaxRate", "InvoiceNumber", "VoucherNumber"))
        ' The output sheet lists only the sale X7 at 800, not the return.
        Assert.Equal("0000456-X7:800", Figures(ReportBus.TableRpt_VatSheet_Output_Excel(#3/1/2037#, #3/31/2037#),
                                               "Amount", "InvoiceNumber", "VoucherNumber"))
        ' The VAT rows run debit minus credit per account: 1331 has 100; 33311 drops to -80 on the
        ' sale and rises by 20 to -60 on the return.
        Assert.Equal("1331:100 33311:-80 33311:-60", Figures(ReportBus.TableRpt_VATmonitoringBook(#3/1/2037#, #3/31/2037#),
                                                             "Balance", "AccountID"))
    End Sub
End Class
