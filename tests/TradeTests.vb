''' <summary>
''' Purchases, sales and sale returns. In March 2023 store W1 receives 10 + 2 of G1 from vendor
''' V11 (I1, with two costs and two import taxes) and 5 from V12 (I2), sells 4 (E1) and takes 1
''' back (R1). The year and the objects are kept apart from the other test classes.
''' </summary>
Public Class TradeTests
    Public Sub New()
        ' Empties every table these tests write to, so the seed below is all that exists.
        Database.Empty("Product", "Store", "ImportType", "Import", "ImportDetail", "ImportCost", "ImportTax",
                       "ExportType", "A1_Export", "ExportDetail", "Table_Sys_SaleReturn", "SaleReturnDetail")
        ' Removing these settings leaves numbering in the form with month and year in the number;
        ' one test saves them to change that.
        For Each name As String In {"ExpenditureNumberContainsMonth", "allowNumberDuplicated", "IsAddMonthYear"}
            ConfigBus.Delete(New ConfigEntity With {.Name = name})
        Next
        ProductBus.AddNew(New ProductEntity With {.ID = "G1", .Name = "Steel bar"})
        StoreBus.AddNew(New StoreEntity With {.ID = "W1", .Name = "Main store"})
        ImportTypeBus.AddNew(New ImportTypeEntity With {.ID = 1, .Name = "Purchase"})
        ExportTypeBus.AddNew(New ExportTypeEntity With {.ID = 1, .Name = "Sale"})
        ' Type 2 carries the ExportReturn stock kind, used later for goods sent back against a
        ' purchase.
        ExportTypeBus.AddNew(New ExportTypeEntity With {.ID = 2, .Name = "Back to vendor", .StockKind = "ExportReturn"})
        ' I1 is dated 5 March and I2 is dated 20 March, a split that the period checks below
        ' depend on.
        ImportBus.AddNew(New ImportEntity With {.ID = "I1", .ImportTypeID = 1, .Number = "0041C0323", .[Date] = #3/5/2023#,
                         .ObjectID = "V11", .ObjectName = "Hoa Phat", .Description = "Steel for March"})
        ImportBus.AddNew(New ImportEntity With {.ID = "I2", .ImportTypeID = 1, .Number = "0042C0323", .[Date] = #3/20/2023#,
                         .ObjectID = "V12", .ObjectName = "Thep Viet", .Description = "Top-up"})
        ' I1 receives 10 for 1000 and 2 for 200, which is quantity 12 and amount 1200; I2 receives
        ' 5 for 600.
        Purchase("I1a", "I1", 10, 1000, "V11", "bars")
        Purchase("I1b", "I1", 2, 200, "V11", "bolts")
        Purchase("I2a", "I2", 5, 600, "V12", "bars")
        ' Costs C1 (40 with tax 4, owed to T11) and C2 (20, owed to T12) both go to 1562, which
        ' totals 60.
        ImportCostBus.AddNew(New ImportCostEntity With {.ID = "C1", .ImportID = "I1", .Amount = 40, .TaxAmount = 4, .StockAccount = "1562",
                             .PayableAccount = "331", .PayableDetail1 = "T11", .TaxAccount = "1331", .Description = "Freight"})
        ImportCostBus.AddNew(New ImportCostEntity With {.ID = "C2", .ImportID = "I1", .Amount = 20, .StockAccount = "1562",
                             .PayableAccount = "331", .PayableDetail1 = "T12", .Description = "Handling"})
        ' X1 adds 120 to stock on 1561 and X2 puts 132 on 1331, together 252 of taxes on I1.
        ImportTaxBus.AddNew(New ImportTaxEntity With {.ID = "X1", .ImportID = "I1", .Amount = 120, .DebitAccount = "1561",
                            .CreditAccount = "3333"})
        ImportTaxBus.AddNew(New ImportTaxEntity With {.ID = "X2", .ImportID = "I1", .Amount = 132, .DebitAccount = "1331",
                            .CreditAccount = "33312"})
        ExportBus.AddNew(New ExportEntity With {.ID = "E1", .ExportTypeID = 1, .Number = "0007/0323", .[Date] = #3/25/2023#,
                         .ObjectID = "K11", .ObjectName = "Minh An", .Description = "Sale of bars"})
        ' Sells 4 of G1 for 800 with tax 80, at a cost of 440 out of 1561.
        ExportDetailBus.AddNew(New ExportDetailEntity With {.ID = "E1a", .ExportID = "E1", .ProductID = "G1", .StoreID = "W1",
                               .Quantity = 4, .Amount = 800, .TaxAmount = 80, .CostAmount = 440, .ReceivableAccount = "131",
                               .ReceivableDetail1 = "K11", .SaleAccount = "5111", .TaxAccount = "33311", .CostAccount = "632",
                               .StockAccount = "1561", .Description = "bars"})
        SaleReturnBus.AddNew(New SaleReturnEntity With {.ID = "R1", .Number = "0003R0323", .[Date] = #3/28/2023#, .ObjectID = "K11",
                             .ObjectName = "Minh An", .Description = "Bent bar", .ExportID = "E1"})
        ' Takes back 1 against E1: 200 of sale, 20 of tax, and 110 of cost returned to stock.
        SaleReturnDetailBus.AddNew(New SaleReturnDetailEntity With {.ID = "R1a", .SaleReturnID = "R1", .ProductID = "G1", .StoreID = "W1",
                                   .Quantity = 1, .Amount = 200, .TaxAmount = 20, .CostAmount = 110, .SaleReturnAccount = "5213",
                                   .PayableAccount = "131", .PayableDetail1 = "K11", .TaxAccount = "33311", .StockAccount = "1561",
                                   .CostAccount = "632", .Description = "bent"})
    End Sub

    ' A purchase line into W1 with its 10% tax, owed to the vendor.
    Private Shared Sub Purchase(ByVal id As String, ByVal importID As String, ByVal quantity As Double, ByVal amount As Double,
                                ByVal vendor As String, ByVal description As String)
        ' Tax is a tenth of the amount: 1000 gives 100, 200 gives 20 and 600 gives 60; the vendor
        ' is the payable detail.
        ImportDetailBus.AddNew(New ImportDetailEntity With {.ID = id, .ImportID = importID, .ProductID = "G1", .StoreID = "W1",
                               .Quantity = quantity, .Amount = amount, .TaxAmount = amount / 10, .StockAccount = "1561",
                               .PayableAccount = "331", .PayableDetail1 = vendor, .TaxAccount = "1331", .Description = description})
    End Sub

    Private Shared Function IDs(ByVal table As DataTable) As String()
        ' Keeps row order, so each assert also checks the listing's order.
        Return table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("ID"))).ToArray()
    End Function

    <Fact>
    Public Sub PurchasesRaiseAndSalesLowerTheStock()
        ' By 31 March: 12 + 5 received, 4 sold and 1 returned, so 14.
        Assert.Equal(14.0, GlobalBus.GetQuantityInventory("G1", "W1", #1/1/2023#, #3/31/2023#))
        ' Up to 20 March the sale and return have not happened; I2 on the 20th counts, so the end
        ' date is inclusive.
        Assert.Equal(17.0, GlobalBus.GetQuantityInventory("G1", "W1", #1/1/2023#, #3/20/2023#))
        ' Both I1 lines: 10 + 2.
        Assert.Equal(12.0, GlobalBus.GetInQuantityImportID("G1", "W1", "I1"))
        Assert.Equal(4.0, GlobalBus.GetOutQuantityExportID("G1", "W1", "E1"))
        Assert.Equal(1.0, GlobalBus.GetSumQuantitySaleReturn("G1", "E1"))
        ' Goods sent back to the vendor leave the stock against the purchase.
        ExportBus.AddNew(New ExportEntity With {.ID = "E2", .ExportTypeID = 2, .Number = "0001/0323", .[Date] = #3/26/2023#,
                         .ImportID = "I1"})
        ExportDetailBus.AddNew(New ExportDetailEntity With {.ID = "E2a", .ExportID = "E2", .ProductID = "G1", .StoreID = "W1",
                               .Quantity = 2})
        ' The return to the vendor is counted against I1, the import it names.
        Assert.Equal(2.0, GlobalBus.GetSumQuantityExportReturn("G1", "I1"))
        Assert.Equal(2.0, GlobalBus.GetOutQuantityExportID("G1", "W1", "E2"))
        ' 14 less the 2 sent back.
        Assert.Equal(12.0, GlobalBus.GetQuantityInventory("G1", "W1", #1/1/2023#, #3/31/2023#))
        ' A voucher that is no longer active moves nothing.
        ExportBus.UpdateStatus("E1", 0)
        ImportBus.UpdateStatus("I2", 0)
        ' With E1 and I2 inactive, their 4 out and 5 in no longer count: 12 + 4 - 5 = 11.
        Assert.Equal(11.0, GlobalBus.GetQuantityInventory("G1", "W1", #1/1/2023#, #3/31/2023#))
        Assert.Equal({"I1"}, ImportBus.GetArrListActive().Cast(Of ImportEntity)().Select(Function(v) v.ID).ToArray())
        ' E1 drops out of the active export list after its status is set to 0.
        Assert.Empty(IDs(ExportBus.GetTableListActive()).Where(Function(id) id = "E1"))
    End Sub

    <Fact>
    Public Sub VouchersPostToTheLedger()
        ' Owed to V11: lines 1200 and their tax 120; the customer: 880 sold less 220 returned.
        Assert.Equal(-1320.0, CDbl(GlobalBus.getBalanceObjectByString("331", "V11", Nothing, Nothing, #3/31/2023#)))
        Assert.Equal(660.0, CDbl(GlobalBus.getBalanceObjectByString("131", "K11", Nothing, Nothing, #3/31/2023#)))
        ' Stock 1561: lines 1800, the duty 120, less 440 sold, plus 110 back; 1562: the costs.
        Assert.Equal(1590.0, CDbl(GlobalBus.getBalanceObjectByString("1561", Nothing, Nothing, Nothing, #3/31/2023#)))
        ' 1562 takes C1's 40 and C2's 20.
        Assert.Equal(60.0, CDbl(GlobalBus.getBalanceObjectByString("1562", Nothing, Nothing, Nothing, #3/31/2023#)))
        SaleReturnBus.UpdateStatus("R1", 0)
        ' With the return inactive, the customer owes the full 800 + 80.
        Assert.Equal(880.0, CDbl(GlobalBus.getBalanceObjectByString("131", "K11", Nothing, Nothing, #3/31/2023#)))
    End Sub

    <Fact>
    Public Sub NewNumbersFollowTheHighestOfTheMonth()
        ' An import number is a four-digit counter, C, and the two-digit month and year; March's
        ' highest is 0042, so 0043 comes next, and April, with no import, starts at 0000.
        Assert.Equal("0043C0323", ImportBus.GetNewNumberImport(1, 3, 2023))
        Assert.Equal("0000C0423", ImportBus.GetNewNumberImport(1, 4, 2023))
        ' Exports use a slash and continue from 0007; an empty April starts at 0001.
        Assert.Equal("0008/0323", ExportBus.GetNewNumberExport(1, 3, 2023))
        Assert.Equal("0001/0423", ExportBus.GetNewNumberExport(1, 4, 2023))
        ' Sale returns use R and take no type; March's 0003 gives 0004, and an empty November
        ' gives 0001.
        Assert.Equal("0004R0323", SaleReturnBus.GetNewNumberSaleReturn(3, 2023))
        Assert.Equal("0001R1123", SaleReturnBus.GetNewNumberSaleReturn(11, 2023))
        ConfigBus.Save(New ConfigEntity With {.Name = "ExpenditureNumberContainsMonth", .Value = "0"})
        ConfigBus.Save(New ConfigEntity With {.Name = "allowNumberDuplicated", .Value = "0"})
        ConfigBus.Save(New ConfigEntity With {.Name = "IsAddMonthYear", .Value = "False"})
        ' With these three settings saved, the same counters come back with no month and year
        ' part.
        Assert.Equal("0043", ImportBus.GetNewNumberImport(1, 3, 2023))
        Assert.Equal("0000", ImportBus.GetNewNumberImport(1, 4, 2023))
        Assert.Equal("0008", ExportBus.GetNewNumberExport(1, 3, 2023))
        Assert.Equal("0004", SaleReturnBus.GetNewNumberSaleReturn(3, 2023))
    End Sub

    <Fact>
    Public Sub ANumberExistsOnlyInItsType()
        Assert.True(ImportBus.IsExistNumber(1, "0041C0323"))
        ' Numbers are checked per type, so the same number is free under type 2.
        Assert.False(ImportBus.IsExistNumber(2, "0041C0323"))
        Assert.True(ExportBus.IsExistNumber(1, "0007/0323"))
        Assert.False(ExportBus.IsExistNumber(2, "0007/0323"))
        Assert.True(SaleReturnBus.IsExistNumber("0003R0323"))
        Assert.False(SaleReturnBus.IsExistNumber("0004R0323"))
    End Sub

    <Fact>
    Public Sub VouchersAreListedInTheirPeriod()
        ' I2, dated 20 March, falls after 19 March.
        Assert.Equal({"I1"}, IDs(ImportBus.ListInTimePeriod(#3/1/2023#, #3/19/2023#)))
        ' Both ends of the period are inclusive: 5 and 20 March.
        Assert.Equal({"I1", "I2"}, IDs(ImportBus.ListInTimePeriod(#3/5/2023#, #3/20/2023#)))
        ' This listing returns a list rather than a table; both March imports are of type 1.
        Assert.Equal(2, ImportBus.ListByImportTypeID_Month_Year(1, 3, 2023).Count)
        Assert.Empty(ImportBus.ListByImportTypeID_Month_Year(1, 4, 2023))
        Assert.Empty(ImportBus.ListByYear(2022).Rows)
        Assert.Equal({"E1"}, IDs(ExportBus.ListInTimePeriod(#3/25/2023#, #3/25/2023#)))
        Assert.Single(ExportBus.ListByExportTypeID_Month_Year(1, 3, 2023))
        Assert.Equal({"R1"}, SaleReturnBus.ListBy_Month_Year(3, 2023).Cast(Of SaleReturnEntity)().Select(Function(v) v.ID).ToArray())
        Assert.Empty(SaleReturnBus.ListInTimePeriod(#4/1/2023#, #4/30/2023#).Rows)
        ' Only I1 is listed; I2 has neither costs nor import taxes.
        Assert.Equal({"I1"}, IDs(ImportBus.ListForApportion(1, 2023)))
        Assert.Equal({"I1a", "I1b", "I2a"}, IDs(ImportDetailBus.ListInTimePeriod(#3/1/2023#, #3/31/2023#)))
        Assert.Equal({"X1", "X2"}, IDs(ImportTaxBus.ListInTimePeriod(#3/1/2023#, #3/31/2023#)))
        ' The costs have no date of their own set, yet they are found on 5 March, the date of I1.
        Assert.Equal({"C1", "C2"}, IDs(ImportCostBus.ListInTimePeriod(#3/5/2023#, #3/5/2023#)))
    End Sub

    <Fact>
    Public Sub SearchesLookInOneTypeAndMonth()
        Assert.Equal({"I2"}, IDs(ImportBus.SearchByObjectName(1, 3, 2023, "Viet")))
        ' The total searched is the lines plus their tax, 1200 + 120; I1's costs and import taxes
        ' are not included.
        Assert.Equal({"I1"}, IDs(ImportBus.SearchByTotalAmount(1, 3, 2023, "1320")))
        ' The word bolts appears only on line I1b.
        Assert.Equal({"I1"}, IDs(ImportBus.SearchByDetailDescription(1, 3, 2023, "bolts")))
        Assert.Equal({"I2"}, IDs(ImportBus.SearchByDate(1, 3, 2023, #3/20/2023#)))
        Assert.Equal({"I1"}, IDs(ImportBus.SearchByObjectID(1, 3, 2023, "V11")))
        ' The word bars appears in the descriptions of lines I1a and I2a.
        Assert.Equal({"I1", "I2"}, IDs(ImportBus.SearchAll(1, 3, 2023, "bars")))
        Assert.Empty(ImportBus.SearchAll(1, 4, 2023, "bars").Rows)
        Assert.Equal({"E1"}, IDs(ExportBus.SearchByNumber(1, 3, 2023, "0007")))
        ' Matches R1a's amount of 200.
        Assert.Equal({"R1"}, IDs(SaleReturnBus.SearchByDetailAmount(3, 2023, "200")))
        Assert.Empty(SaleReturnBus.SearchAll(3, 2023, "nothing like it").Rows)
        ImportBus.Update(New ImportEntity With {.ID = "I1", .ImportTypeID = 1, .Number = "0041C0323", .[Date] = #3/5/2023#,
                         .ObjectID = "V11", .ObjectName = "Hoa Phat", .InvoiceID = "INV1"})
        ' Both numbers contain C0323, yet once I1 carries INV1, only I2, which has no invoice, is
        ' returned.
        Assert.Equal({"I2"}, IDs(ImportBus.SearchAllForInvoice(1, 3, 2023, "C0323")))
        Assert.Equal({"I1"}, IDs(ImportBus.ListByInvoiceID("INV1", 1, 3, 2023)))
        ' Amounts come back as text: I1 is 1200 + 120, E1 is 800 + 80 and R1 is 200 + 20.
        Assert.Equal("1320", ImportBus.GetAmountByKey("I1"))
        Assert.Equal("880", ExportBus.GetAmountByKey("E1"))
        Assert.Equal("220", SaleReturnBus.GetAmountByKey("R1"))
    End Sub

    <Fact>
    Public Sub LineCostAndTaxSumsFollowTheAccounts()
        ' Lines and their tax owed to V11: 1200 + 120.
        Assert.Equal(1320.0, ImportDetailBus.GetSumPayableAmount("I1", "331", "V11", Nothing))
        Assert.Equal(1200.0, ImportDetailBus.GetSumStockAmount("I1", "1561", Nothing, Nothing))
        Assert.Equal(120.0, ImportDetailBus.GetSumTaxAmount("I1", "1331", Nothing, Nothing))
        ' Import lines carry no cost amount, so this sums to 0.
        Assert.Equal(0.0, ImportDetailBus.GetSumCostAmount("I1", "1561", Nothing, Nothing))
        ' Only C1 is owed to T11: 40 plus its tax of 4.
        Assert.Equal(44.0, ImportCostBus.GetSumPayableAmount("I1", "331", "T11", Nothing))
        Assert.Equal(60.0, ImportCostBus.GetSumStockAmount("I1", "1562", Nothing, Nothing))
        ' C2 has no tax, so only C1's 4 counts.
        Assert.Equal(4.0, ImportCostBus.GetSumTaxAmount("I1", "1331", Nothing, Nothing))
        Assert.Equal(120.0, ImportTaxBus.GetSumDebitAmount("I1", "1561", Nothing, Nothing))
        Assert.Equal(132.0, ImportTaxBus.GetSumCreditAmount("I1", "33312", Nothing, Nothing))
        ' I2 has no import tax, so the sum is 0.
        Assert.Equal(0.0, ImportTaxBus.GetSumCreditAmount("I2", "33312", Nothing, Nothing))
        ' The customer owes the sale plus tax: 800 + 80.
        Assert.Equal(880.0, ExportDetailBus.GetSumReceivableAmount("E1", "131", "K11", Nothing))
        Assert.Equal(800.0, ExportDetailBus.GetSumSaleAmount("E1", "5111", Nothing, Nothing))
        Assert.Equal(440.0, ExportDetailBus.GetSumCostAmount("E1", "632", Nothing, Nothing))
        ' Stock leaves at the cost amount, so 1561 and 632 both take 440.
        Assert.Equal(440.0, ExportDetailBus.GetSumStockAmount("E1", "1561", Nothing, Nothing))
        Assert.Equal(80.0, ExportDetailBus.GetSumTaxAmount("E1", "33311", Nothing, Nothing))
        ' Returned sale plus tax: 200 + 20.
        Assert.Equal(220.0, SaleReturnDetailBus.GetSumPayableAmount("R1", "131", "K11", Nothing))
        Assert.Equal(200.0, SaleReturnDetailBus.GetSumSaleReturnAmount("R1", "5213", Nothing, Nothing))
        Assert.Equal(110.0, SaleReturnDetailBus.GetSumStockAmount("R1", "1561", Nothing, Nothing))
        Assert.Equal(110.0, SaleReturnDetailBus.GetSumCostAmount("R1", "632", Nothing, Nothing))
        Assert.Equal(20.0, SaleReturnDetailBus.GetSumTaxAmount("R1", "33311", Nothing, Nothing))
    End Sub

    <Fact>
    Public Sub CostsAndTaxesAreSpreadOverTheLinesByAmount()
        Dim costs As DataTable = ImportDetailBus.GetApportionDetailByImportID("I1")
        ' Costs of 60 are split by line amount: 60 × 1000 / 1200 = 50 and 60 × 200 / 1200 = 10.
        Assert.Equal({50.0, 10.0}, costs.Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r("ApportionAmount"))).ToArray())
        Dim taxes As DataTable = ImportDetailBus.GetAppImportTaxDetailByImportID("I1")
        ' Both taxes, 120 + 132 = 252, are split the same way: 210 and 42.
        Assert.Equal({210.0, 42.0}, taxes.Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r("ApportionAmount"))).ToArray())
    End Sub

    <Fact>
    Public Sub VouchersAndLinesAreChangedAndRemoved()
        ' Save on existing I2 updates it and moves it to 21 March.
        ImportBus.Save(New ImportEntity With {.ID = "I2", .ImportTypeID = 1, .Number = "0042C0323", .[Date] = #3/21/2023#, .ObjectName = "Thep Viet JSC"})
        ImportBus.Save(New ImportEntity With {.ID = "I3", .ImportTypeID = 1, .Number = "0001C0423", .[Date] = #4/2/2023#})
        Assert.Equal("Thep Viet JSC", ImportBus.GetItemByKey("I2").ObjectName)
        ' The stored voucher reads status 1, the value the earlier test switched off with 0.
        Assert.Equal(1, CInt(ImportBus.GetItemByKey("I2").Status))
        Assert.True(ImportBus.isExist("I3"))
        ImportDetailBus.Update(New ImportDetailEntity With {.ID = "I2a", .ImportID = "I2", .ProductID = "G1", .StoreID = "W1", .Quantity = 6, .Amount = 720})
        Assert.Equal(6.0, ImportDetailBus.GetItemByKey("I2a").Quantity)
        ImportBus.Delete(New ImportEntity With {.ID = "I1"})
        Assert.Null(ImportBus.GetItemByKey("I1"))
        ' Deleting I1 takes its lines with it, leaving only I2a.
        Assert.Equal({"I2a"}, IDs(ImportDetailBus.GetListTable()))
        ' Both costs and both taxes belonged to I1 and went with it.
        Assert.Empty(ImportCostBus.GetListArr())
        Assert.Empty(ImportTaxBus.ListByimportID("I1").Rows)
        ' Save adds E1b since it did not exist.
        ExportDetailBus.Save(New ExportDetailEntity With {.ID = "E1b", .ExportID = "E1", .ProductID = "G1", .StoreID = "W1", .Quantity = 1, .Amount = 210})
        Assert.Equal({"E1a", "E1b"}, IDs(ExportDetailBus.ListByExportID("E1")))
        ExportDetailBus.Delete(New ExportDetailEntity With {.ID = "E1a"})
        Assert.Equal({"E1b"}, IDs(ExportDetailBus.GetListTable()))
        SaleReturnBus.Update(New SaleReturnEntity With {.ID = "R1", .Number = "0003R0323", .[Date] = #3/29/2023#, .ObjectName = "Minh An Co"})
        ' R1 is the only return, so it is entry 0.
        Assert.Equal("Minh An Co", CType(SaleReturnBus.GetListArr()(0), SaleReturnEntity).ObjectName)
        SaleReturnBus.Delete(New SaleReturnEntity With {.ID = "R1"})
        Assert.False(SaleReturnBus.isExist("R1"))
        ' Deleting R1 also removes its line.
        Assert.Empty(SaleReturnDetailBus.GetListArr())
        ImportTypeBus.Save(New ImportTypeEntity With {.ID = 1, .Name = "Local purchase"})
        Assert.Equal("Local purchase", ImportTypeBus.GetItemByKey(1).Name)
        ExportTypeBus.Delete(New ExportTypeEntity With {.ID = 2})
        Assert.False(ExportTypeBus.isExist(2))
    End Sub
End Class
