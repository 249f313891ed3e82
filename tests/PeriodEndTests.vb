''' <summary>
''' Period end in 2035: average prices and the cost of sales of a month, the depreciation and
''' apportion entries generated for a month, the apportioned values and the stock carried to the
''' next year, and data maintenance (server time, backup, clean-up).
''' </summary>
Public Class PeriodEndTests
    ''' <summary>
    ''' The constructor runs before each test, because xUnit builds a new instance for every test.
    ''' Every test therefore starts with these tables emptied and sees only the rows it adds itself.
    ''' </summary>
    Public Sub New()
        Database.Empty("Product", "Store", "Inventories", "InnerImExportType", "InnerImExport", "InnerImExportDetail",
                       "StockTransfer", "StockTransferDetail", "ExportType", "A1_Export", "ExportDetail", "FixedAsset",
                       "FA_depEntries", "FALiquidation", "Tool", "ToolEntries", "Tool_balance", "StopApportionTool",
                       "DamageTool", "DE_balance", "DE_depEntries", "AutoCloseEntries", "BackupHistory",
                       "PayVacation", "TetBonus", "TaxDeclareReport_balance", "CompanyIncomeTax_balance", "FinancialInterpretation_balance")
    End Sub

    ''' <summary>
    ''' Adds one internal receipt or issue voucher for product PE1. The header's number equals its
    ''' ID, and it has a single detail line keyed by the ID with "a" appended, which the tests read
    ''' back by that key. Issues are passed an amount of 0, so any amount an issue shows afterwards
    ''' was written by the price run.
    ''' </summary>
    Private Shared Sub Inner(ByVal id As String, ByVal type As Integer, ByVal day As Date, ByVal quantity As Double, ByVal amount As Double,
                             Optional ByVal store As String = "SE1")
        InnerImExportBus.AddNew(New InnerImExportEntity With {.ID = id, .InnerImExTypeID = type, .Number = id, .[Date] = day, .StoreID = store})
        InnerImExportDetailBus.AddNew(New InnerImExportDetailEntity With {.ID = id & "a", .InnerImExportID = id, .ProductID = "PE1",
                                      .Quantity = quantity, .Amount = amount, .ConvertedAmount = amount, .DebitAccount = "1529", .CreditAccount = "1549"})
    End Sub

    ''' <summary>
    ''' Adds a sale of PE1 from store SE1 with one detail line keyed by the ID plus "a". The sale
    ''' amount is fixed at 999, since only the cost amount written by the cost-of-sales run is
    ''' checked.
    ''' </summary>
    Private Shared Sub Sale(ByVal id As String, ByVal day As Date, ByVal quantity As Double)
        ExportBus.AddNew(New ExportEntity With {.ID = id, .ExportTypeID = 1, .Number = id, .[Date] = day})
        ExportDetailBus.AddNew(New ExportDetailEntity With {.ID = id & "a", .ExportID = id, .ProductID = "PE1", .StoreID = "SE1",
                               .Quantity = quantity, .Amount = 999, .ReceivableAccount = "1319", .SaleAccount = "5119",
                               .CostAccount = "6329", .StockAccount = "1569"})
    End Sub

    <Fact>
    Public Sub IssuesAndSalesOfTheMonthTakeItsAveragePrice()
        InventoriesBus.AddNew(New InventoriesEntity With {.StoreID = "SE1", .ProductID = "PE1", .Year = 2035, .Quantity = 10, .Amount = 1000})
        InnerImExportTypeBus.AddNew(New InnerImExportTypeEntity With {.ID = 1, .Name = "Receipt", .IsImport = True})
        InnerImExportTypeBus.AddNew(New InnerImExportTypeEntity With {.ID = 2, .Name = "Issue"})
        ExportTypeBus.AddNew(New ExportTypeEntity With {.ID = 1, .Name = "Sale"})
        Inner("R5", 1, #5/5/2035#, 10, 3000)
        Inner("I5", 2, #5/10/2035#, 4, 0)
        StockTransferBus.AddNew(New StockTransferEntity With {.ID = "T5", .Number = "T5", .[Date] = #5/12/2035#, .FromStoreID = "SE1", .ToStoreID = "SE2"})
        StockTransferDetailBus.AddNew(New StockTransferDetailEntity With {.ID = "T5a", .StockTransferID = "T5", .ProductID = "PE1", .Quantity = 2})
        Sale("E5", #5/20/2035#, 5)
        Sale("E6", #6/3/2035#, 1)
        ' May average for SE1 and PE1. The opening 10 worth 1000 plus the receipt of 10 worth 3000
        ' gives 20 worth 4000, so 200 a unit. The issue of 4, the transfer of 2 and the sale of 5
        ' all leave that price at 200.
        GlobalBus.UpdateAvgPriceByMonth(5, 2035)
        Assert.Equal(200.0, GlobalBus.getAvgPriceByMonth("SE1", "PE1", 5, 2035))
        ' The issue is written at the average: price 200 and amount 4 × 200 = 800. The receipt
        ' keeps the 3000 it was entered with.
        Assert.Equal({200.0, 800.0}, {InnerImExportDetailBus.GetItemByKey("I5a").Price, InnerImExportDetailBus.GetItemByKey("I5a").Amount})
        Assert.Equal(3000.0, InnerImExportDetailBus.GetItemByKey("R5a").Amount)
        ' The transfer line was added without an amount; the run writes 2 × 200 = 400.
        Assert.Equal(400.0, StockTransferDetailBus.GetItemByKey("T5a").Amount)
        ' Cost of sales runs once the month's average is set. The May sale of 5 takes 5 × 200 =
        ' 1000, and the June sale E6 stays at 0 because only May is costed here.
        GlobalBus.UpdatePrimeCost(5, 2035)
        Assert.Equal(1000.0, ExportDetailBus.GetItemByKey("E5a").CostAmount)
        Assert.Equal(0.0, ExportDetailBus.GetItemByKey("E6a").CostAmount)
    End Sub

    ' SE1 opens 2035 with 10 worth 1600; in July it sends 5 to SE2, which issues 2 of them.
    Private Shared Sub JulyTransfer()
        InventoriesBus.AddNew(New InventoriesEntity With {.StoreID = "SE1", .ProductID = "PE1", .Year = 2035, .Quantity = 10, .Amount = 1600})
        InnerImExportTypeBus.AddNew(New InnerImExportTypeEntity With {.ID = 2, .Name = "Issue"})
        StockTransferBus.AddNew(New StockTransferEntity With {.ID = "T7", .Number = "T7", .[Date] = #7/2/2035#, .FromStoreID = "SE1", .ToStoreID = "SE2"})
        StockTransferDetailBus.AddNew(New StockTransferDetailEntity With {.ID = "T7a", .StockTransferID = "T7", .ProductID = "PE1", .Quantity = 5})
        ' The issue is from SE2, which has no opening stock, so its only source of price is the
        ' July transfer in from SE1.
        Inner("I7", 2, #7/9/2035#, 2, 0, "SE2")
    End Sub

    <Fact>
    Public Sub OneRunPricesAnIssueFromTheStoreATransferEnters()
        JulyTransfer()
        ' One run over July prices both the transfer and the issue. SE1's 1600 / 10 = 160 a unit
        ' moves 5 × 160 = 800 into SE2, so SE2's issue of 2 comes out at 2 × 160 = 320.
        GlobalBus.UpdateAvgPriceByMonth(7, 2035)
        Assert.Equal(320.0, InnerImExportDetailBus.GetItemByKey("I7a").Amount)
    End Sub

    <Fact>
    Public Sub TheYearEndStockOpensTheNextYearInPlaceOfAnEarlierCarry()
        JulyTransfer()
        ' A carry of 99 units already stands for SE2 in 2036, and the year-end run has to
        ' overwrite it rather than add to it.
        InventoriesBus.AddNew(New InventoriesEntity With {.StoreID = "SE2", .ProductID = "PE1", .Year = 2036, .Quantity = 99})
        GlobalBus.UpdateAvgPriceByMonth(7, 2035)
        ' Carried to 2036: SE1 keeps 10 − 5 = 5 worth 1600 − 800 = 800. SE2 keeps 5 − 2 = 3 worth
        ' 800 − 320 = 480, replacing the 99 seeded above.
        GlobalBus.UpdateBalanceToNextYear(2035)
        Assert.Equal({"5 800", "3 480"}, {"SE1", "SE2"}.Select(Function(store) InventoriesBus.GetItemByKey(store, "PE1", 2036)).Select(
                     Function(i) i.Quantity & " " & i.Amount).ToArray())
    End Sub

    <Fact>
    Public Sub DepreciationAndApportionEntriesAreGeneratedForAMonth()
        ' Entries take the asset's or the expense's own accounts, from its first month (F2, D2) on.
        FixedAssetBus.AddNew(New FixedAssetEntity With {.ID = "F1", .Name = "Press", .OrgCost = 1200, .UsedDate = #1/1/2035#, .LifeMonths = 12,
                                                        .DebitAccountID = "6274", .CreditAccountID = "2141"})
        ' F2 comes into use on 20 March, yet March already gets a full month of 600 / 6 = 100.
        FixedAssetBus.AddNew(New FixedAssetEntity With {.ID = "F2", .Name = "Van", .OrgCost = 600, .UsedDate = #3/20/2035#, .LifeMonths = 6,
                                                        .DebitAccountID = "6414", .CreditAccountID = "2141"})
        FixedAssetBus.AddNew(New FixedAssetEntity With {.ID = "F3", .Name = "Fan", .OrgCost = 300, .UsedDate = #1/1/2035#, .LifeMonths = 3})
        ' F3 is liquidated in March, so it gets no March entry even though its use began in
        ' January.
        FALiquidationBus.AddNew(New FALiquidationEntity With {.ID = "L3", .FAID = "F3", .LiquidationDate = #3/10/2035#})
        ' February's entry for F1 already holds ID 7. The new entries here take 8 and 9, and F1
        ' gets only March's 1200 / 12 = 100.
        FA_depEntriesBus.AddNew(New FA_depEntriesEntity With {.ID = "7", .Month = 2, .Year = 2035, .FAID = "F1", .Amount = 100, .ConvertedAmount = 100})
        Dim dep As DataTable = GlobalBus.GetTableAutoGenerateDepEntries(3, 2035)
        Assert.Equal({"8 F1 6274 2141 100", "9 F2 6414 2141 100"}, dep.Rows.Cast(Of DataRow)().Select(
                     Function(r) r("ID") & " " & r("FAID") & " " & r("DebitAccountID") & " " & r("CreditAccountID") & " " & CDbl(r("Amount"))).ToArray())
        ToolBus.AddNew(New ToolEntity With {.ID = "TL1", .Name = "Jig", .StartDate = #1/1/2035#, .Amount = 300, .Months = 3,
                                            .DebitAccountID = "6273", .CreditAccountID = "2429", .CurrencyID = "VND"})
        ' A tool apportions 300 / 3 = 100 in each of its three months, March included.
        Assert.Equal(100.0, CDbl(GlobalBus.GetTableAutoGenerateTool_Entries(3, 2035).Rows(0)("Amount")))
        ' A deferred expense apportions Amount / Months a month, up to what is left (D1), and nothing once all is (D3).
        DE_balanceBus.AddNew(New DE_balanceEntity With {.DEID = "D1", .Year = 2035, .Name = "Rent", .Amount = 1000, .ProgAppValue = 700,
                                                        .Months = 4, .DebitAccountID = "6427", .CreditAccountID = "2429", .CurrencyID = "VND"})
        DE_balanceBus.AddNew(New DE_balanceEntity With {.DEID = "D2", .Year = 2035, .Name = "Fees", .Amount = 600,
                                                        .Months = 4, .DebitAccountID = "6428", .CreditAccountID = "2429", .CurrencyID = "VND"})
        DE_balanceBus.AddNew(New DE_balanceEntity With {.DEID = "D3", .Year = 2035, .Name = "Ads", .Amount = 300, .ProgAppValue = 300, .Months = 3})
        DE_depEntriesBus.AddNew(New DE_depEntriesEntity With {.ID = "D1", .Month = 2, .Year = 2035, .Amount = 200, .ConvertedAmount = 200})
        ' D1 would apportion 1000 / 4 = 250, but the 700 in its balance and the 200 posted for
        ' February leave 1000 − 700 − 200 = 100. D2 has nothing apportioned yet and takes 600 / 4
        ' = 150. D3 already holds its whole 300 and gives no row.
        Dim de As DataTable = GlobalBus.GetTableAutoGenerateDE_Entries(3, 2035)
        Assert.Equal({"D1 6427 2429 VND 100", "D2 6428 2429 VND 150"}, de.Rows.Cast(Of DataRow)().Select(
                     Function(r) r("ID") & " " & r("DebitAccountID") & " " & r("CreditAccountID") & " " & r("CurrencyID") & " " & CDbl(r("Amount"))).ToArray())
    End Sub

    <Fact>
    Public Sub WhatIsApportionedByTheMonthOpensTheNextYear()
        ToolBus.AddNew(New ToolEntity With {.ID = "TL1", .Name = "Jig", .StartDate = #1/1/2035#, .Amount = 300, .Months = 3})
        ToolBus.AddNew(New ToolEntity With {.ID = "TL2", .Name = "Vice", .StartDate = #7/1/2035#, .Amount = 90, .Months = 3})
        Tool_balanceBus.AddNew(New Tool_balanceEntity With {.ProductID = "TL1", .Year = 2035, .Amount = 300, .ProgAppValue = 20})
        ToolEntriesBus.AddNew(New ToolEntriesEntity With {.ID = "TL1", .Month = 1, .Year = 2035, .Amount = 100})
        ToolEntriesBus.AddNew(New ToolEntriesEntity With {.ID = "TL1", .Month = 4, .Year = 2035, .Amount = 100})
        ' Apportioned value of the tools through March: TL1's opening 20 plus January's entry of
        ' 100 gives 120. The April entry lies after the month and is left out. TL2 has no balance
        ' row for 2035 and is not listed.
        Dim tools As DataTable = GlobalBus.ResetAppTool_Balance(3, 2035)
        Assert.Equal({"TL1 120"}, tools.Rows.Cast(Of DataRow)().Select(Function(r) r("ProductID") & " " & CDbl(r("ProgAppValue"))).ToArray())
        DE_balanceBus.AddNew(New DE_balanceEntity With {.DEID = "D1", .Year = 2035, .Name = "Rent", .Amount = 1000, .ProgAppValue = 700,
                                                        .Months = 10, .DebitAccountID = "6427"})
        DE_depEntriesBus.AddNew(New DE_depEntriesEntity With {.ID = "D1", .Month = 2, .Year = 2035, .Amount = 200})
        ' D1 already has a 2036 row, and the carry has to replace its apportioned value of 1.
        DE_balanceBus.AddNew(New DE_balanceEntity With {.DEID = "D1", .Year = 2036, .Name = "Rent", .Amount = 1000, .ProgAppValue = 1})
        ' Closing December carries D1's 700 plus February's 200 = 900 into 2036. The months and
        ' debit account come over from the 2035 row, since the 2036 row was added without them.
        Assert.Equal(1, GlobalBus.ResetAppDE_Balance(12, 2035).Rows.Count)
        Dim carried As DE_balanceEntity = DE_balanceBus.GetItemByKey("D1", 2036)
        Assert.Equal("900 10 6427", carried.ProgAppValue & " " & carried.Months & " " & carried.DebitAccountID)
    End Sub

    ''' <summary>
    ''' Total row count of five voucher tables, so a single scalar covers all of them in each check.
    ''' </summary>
    Private Const Vouchers As String = "SELECT (SELECT COUNT(*) FROM AutoCloseEntries) + (SELECT COUNT(*) FROM ToolEntries) + (SELECT COUNT(*) FROM A1_Export)" &
                                     " + (SELECT COUNT(*) FROM PayVacation) + (SELECT COUNT(*) FROM TetBonus)"
    ''' <summary>
    ''' Total row count of the three balance tables, counted apart from the vouchers because the two
    ''' clean-ups treat them differently.
    ''' </summary>
    Private Const Balances As String = "SELECT (SELECT COUNT(*) FROM TaxDeclareReport_balance) + (SELECT COUNT(*) FROM CompanyIncomeTax_balance)" &
                                       " + (SELECT COUNT(*) FROM FinancialInterpretation_balance)"

    ' An opening balance, a row in each of the five tables that Vouchers counts and in each of the three that Balances counts.
    Private Shared Sub Fill()
        AccBalanceBus.Save(New AccBalanceEntity With {.AccountID = "9991", .CurrencyID = "VND", .Year = 2035, .OpenDebitVND = 1})
        AutoCloseEntriesBus.InsertOther("KC", "1", "9991", Nothing, Nothing, "9992", Nothing, Nothing, "VND", 5, 5, "x", 1, Nothing, "admin", 1, 1, 2035)
        ToolEntriesBus.AddNew(New ToolEntriesEntity With {.ID = "TL9", .Month = 1, .Year = 2035, .Amount = 1})
        ExportBus.AddNew(New ExportEntity With {.ID = "E9", .ExportTypeID = 1, .Number = "E9", .[Date] = #1/9/2035#})
        PayVacationBus.AddNew(New PayVacationEntity With {.EmployeeID = "E9", .Year = 2035})
        TetBonusBus.AddNew(New TetBonusEntity With {.EmployeeID = "E9", .Year = 2035})
        TaxDeclareReport_balanceBus.Save(New TaxDeclareReport_balanceEntity With {.ID = 1, .Month = 1, .Year = 2035, .Amount = 1})
        CompanyIncomeTax_balanceBus.Save(New CompanyIncomeTax_balanceEntity With {.ID = 1, .Year = 2035, .Amount = 1})
        FinancialInterpretation_balanceBus.Save(New FinancialInterpretation_balanceEntity With {.ID = 1, .Year = 2035, .Amount = 1})
        ' Guards the clean-up checks: a later count of 0 proves something only if every table
        ' first held its row.
        Assert.Equal({5L, 3L}, {CLng(Database.Scalar(Vouchers)), CLng(Database.Scalar(Balances))})
    End Sub

    <Fact>
    Public Sub CleanDataEmptiesTheVouchersAndDeleteAllDataTheBalancesToo()
        ' The server clock is compared with the local one, with five minutes of leeway either way
        ' so small differences between the two clocks pass.
        Assert.InRange(GlobalBus.getServerDatetime(), Date.Now.AddMinutes(-5), Date.Now.AddMinutes(5))
        GlobalBus.BackupDataBase("admin")
        ' In MySQL the comparison inside CONCAT yields 1 when true. The expected text therefore
        ' says the backup row records user admin, database accounting_backup and a table count
        ' equal to the number of base tables in the current schema.
        Assert.Equal("admin accounting_backup 1", Database.Scalar("SELECT CONCAT(Username, ' ', DatabaseName, ' ', TableCount = (SELECT COUNT(*) " &
                     "FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() AND TABLE_TYPE = 'BASE TABLE')) FROM BackupHistory"))
        Fill()
        ' CleanData empties all five voucher tables but keeps the opening account balance.
        GlobalBus.CleanData()
        Assert.Equal(0L, CLng(Database.Scalar(Vouchers)))
        Assert.NotNull(AccBalanceBus.GetItemByKey("9991", "VND", 2035))
        ' The tables are refilled so that DeleteAllData is checked against the same starting
        ' counts of 5 and 3.
        Fill()
        ' DeleteAllData goes further than CleanData: the opening balance and the three balance
        ' tables are emptied too.
        GlobalBus.DeleteAllData()
        Assert.Equal(0L, CLng(Database.Scalar(Vouchers)))
        Assert.Null(AccBalanceBus.GetItemByKey("9991", "VND", 2035))
        Assert.Equal(0L, CLng(Database.Scalar(Balances)))
    End Sub
End Class
