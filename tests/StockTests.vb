''' <summary>
''' Stock transfers, inner receipts and issues, and the quantities and prices GlobalBus computes
''' from them. Store S1 opens 2024 with 10 of P1 worth 1000; in March it receives 10 for 1300,
''' issues 4 for 460 and sends 3 for 345 to S2.
''' </summary>
Public Class StockTests
    Public Sub New()
        Database.Empty("Product", "Store", "Inventories", "StockTransfer", "StockTransferDetail",
                       "InnerImExportType", "InnerImExport", "InnerImExportDetail")
        ProductBus.AddNew(New ProductEntity With {.ID = "P1", .Name = "Steel bar"})
        ProductBus.AddNew(New ProductEntity With {.ID = "P2", .Name = "Paint"})
        StoreBus.AddNew(New StoreEntity With {.ID = "S1", .Name = "Main store"})
        StoreBus.AddNew(New StoreEntity With {.ID = "S2", .Name = "Yard"})
        StoreBus.AddNew(New StoreEntity With {.ID = "S3", .Name = "Empty"})
        ' The only opening stock is S1's 10 of P1 worth 1000, so S2 and S3 start 2024 empty.
        InventoriesBus.AddNew(New InventoriesEntity With {.StoreID = "S1", .ProductID = "P1", .Year = 2024, .Quantity = 10, .Amount = 1000})
        InnerImExportTypeBus.AddNew(New InnerImExportTypeEntity With {.ID = 1, .Name = "Receipt", .IsImport = True})
        InnerImExportTypeBus.AddNew(New InnerImExportTypeEntity With {.ID = 2, .Name = "Issue"})
        ' Receipt on 5 March; with the opening it gives 20 worth 2300 before any stock goes out.
        Inner("R1", 1, "0007.0324", #3/5/2024#, "P1", 10, 1300, "Receipt from workshop")
        Inner("I1", 2, "0001.0324", #3/10/2024#, "P1", 4, 460, "Issue to site")
        ' Dated 15 March, so it falls after the 12 March cut-off used below.
        StockTransferBus.AddNew(New StockTransferEntity With {.ID = "T1", .Number = "0012CK0324", .[Date] = #3/15/2024#,
                                .FromStoreID = "S1", .ToStoreID = "S2", .ObjectName = "Mr Binh", .Description = "To the yard"})
        StockTransferDetailBus.AddNew(New StockTransferDetailEntity With {.ID = "T1a", .StockTransferID = "T1", .ProductID = "P1",
                                      .Quantity = 3, .Amount = 345, .ConvertedAmount = 345, .DebitAccount = "1561", .CreditAccount = "1561", .Description = "bars"})
    End Sub

    ''' <summary>
    ''' Writes one header at S1 and a single line with the suffix "a", debit 1521 and credit 154,
    ''' whose converted amount equals the amount.
    ''' </summary>
    Private Shared Sub Inner(ByVal id As String, ByVal type As Integer, ByVal number As String, ByVal day As Date,
                             ByVal product As String, ByVal quantity As Double, ByVal amount As Double, ByVal description As String)
        InnerImExportBus.AddNew(New InnerImExportEntity With {.ID = id, .InnerImExTypeID = type, .Number = number, .[Date] = day,
                                .StoreID = "S1", .Description = description})
        InnerImExportDetailBus.AddNew(New InnerImExportDetailEntity With {.ID = id & "a", .InnerImExportID = id, .ProductID = product,
                                      .Quantity = quantity, .Amount = amount, .ConvertedAmount = amount, .DebitAccount = "1521", .CreditAccount = "154"})
    End Sub

    ''' <summary>
    ''' Reads one column of every row as a string, in row order.
    ''' </summary>
    Private Shared Function Column(ByVal table As DataTable, ByVal name As String) As String()
        Return table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(name))).ToArray()
    End Function

    <Fact>
    Public Sub QuantityOnHandFollowsReceiptsIssuesAndTransfers()
        ' 10 + 10 - 4 - 3 = 13 for S1 by the end of March.
        Assert.Equal(13.0, GlobalBus.GetQuantityInventory("P1", "S1", #1/1/2024#, #3/31/2024#))
        ' A 12 March cut-off leaves out the transfer: 10 + 10 - 4 = 16.
        Assert.Equal(16.0, GlobalBus.GetQuantityInventory("P1", "S1", #1/1/2024#, #3/12/2024#))
        Assert.Equal(3.0, GlobalBus.GetQuantityInventory("P1", "S2", #1/1/2024#, #3/31/2024#))
        ' The transfer's 3 is returned as a positive quantity even for S1, the store it leaves.
        Assert.Equal(3.0, GlobalBus.GetQuantityByStockTransferID("P1", "S1", "T1"))
        Assert.Equal(10.0, GlobalBus.GetQuantityByInnerImExportID("P1", "S1", "R1"))
        ' There is no voucher E1, so the quantity is 0.
        Assert.Equal(0.0, GlobalBus.GetOutQuantityExportID("P1", "S1", "E1"))
        ' A voucher that is no longer active moves nothing.
        StockTransferBus.UpdateStatus("T1", 0)
        ' With status 0 the transfer no longer adds 3 to S2.
        Assert.Equal(0.0, GlobalBus.GetQuantityInventory("P1", "S2", #1/1/2024#, #3/31/2024#))
        ' S1 is back to 10 + 10 - 4 = 16.
        Assert.Equal(16.0, GlobalBus.GetQuantityInventory("P1", "S1", #1/1/2024#, #3/31/2024#))
    End Sub

    <Fact>
    Public Sub AveragePriceWeighsTheStockAtTheStartWithTheReceipts()
        Inner("R2", 1, "0001.0424", #4/2/2024#, "P1", 7, 1050, "April receipt")
        ' The 2 April receipt falls after the cut-off: (1000 + 1300) / (10 + 10) = 115.
        Assert.Equal(115.0, GlobalBus.getAvgPriceByTime("S1", "P1", #3/31/2024#))
        ' S2's only stock is the transfer's 3 for 345, which is also 115 each.
        Assert.Equal(115.0, GlobalBus.getAvgPriceByTime("S2", "P1", #3/31/2024#))
        ' April starts with 13 worth 1000 + 1300 - 460 - 345 = 1495 and receives 7 for 1050.
        Assert.Equal(127.25, GlobalBus.getAvgPriceByMonth("S1", "P1", 4, 2024))
        ' P2 has no stock and no receipt at S1, so the price is 0.
        Assert.Equal(0.0, GlobalBus.getAvgPriceByMonth("S1", "P2", 4, 2024))
    End Sub

    <Fact>
    Public Sub ALineInAnotherCurrencyMovesStockAtItsConvertedAmount()
        InnerImExportBus.AddNew(New InnerImExportEntity With {.ID = "R3", .InnerImExTypeID = 1, .Number = "0002.0324", .[Date] = #3/6/2024#, .StoreID = "S3"})
        InnerImExportDetailBus.AddNew(New InnerImExportDetailEntity With {.ID = "R3a", .InnerImExportID = "R3", .ProductID = "P2",
                                      .Quantity = 2, .CurrencyID = "USD", .Amount = 10, .ConvertedAmount = 250})
        ' 250 / 2 = 125, computed from ConvertedAmount; the USD amount of 10 would have given 5.
        Assert.Equal(125.0, GlobalBus.getAvgPriceByTime("S3", "P2", #3/31/2024#))
    End Sub

    <Fact>
    Public Sub StoresAndProductsWithStockAreListed()
        ' S3 has no stock and no movement, so it is not listed.
        Assert.Equal({"S1", "S2"}, Column(GlobalBus.ListStoreHasDataByTime(#3/1/2024#, #3/31/2024#), "ID"))
        Assert.Equal({"P1"}, Column(GlobalBus.ListProductHasDataByStoreID_Time("S2", #3/1/2024#, #3/31/2024#), "ID"))
        ' Stock moved earlier in the year counts in a later period.
        Assert.Equal({"S1", "S2"}, Column(GlobalBus.ListStoreHasDataByTime(#4/1/2024#, #4/30/2024#), "ID"))
        ' S2's P1 arrived in March and still appears in April, though nothing moved that month.
        Assert.Equal({"P1"}, Column(GlobalBus.ListProductHasDataByStoreID_Time("S2", #4/1/2024#, #4/30/2024#), "ID"))
        Dim book As DataTable = GlobalBus.GetProductListToAdjustInventory(3, 2024)
        Assert.Equal({"S1", "S2"}, Column(book, "StoreID"))
        ' March closing quantities per store: S1 13 and S2 3.
        Assert.Equal({"13", "3"}, Column(book, "Quantity"))
    End Sub

    <Fact>
    Public Sub NewNumbersFollowTheHighestOfTheMonth()
        ' The next number is the month's highest plus one, keeping four digits, then CK, then the
        ' month and two-digit year.
        Assert.Equal("0013CK0324", StockTransferBus.GetNewNumberStockTransfer(3, 2024))
        Assert.Equal("0001CK0424", StockTransferBus.GetNewNumberStockTransfer(4, 2024))
        StockTransferBus.AddNew(New StockTransferEntity With {.ID = "T2", .Number = "0002CK0524", .[Date] = #5/2/2024#})
        ' Only one May transfer exists, yet the next number is 0003, so it follows the highest
        ' number, not the count.
        Assert.Equal("0003CK0524", StockTransferBus.GetNewNumberStockTransfer(5, 2024))
        ' Receipt numbers run per type and month: type 1's highest in March is 0007.0324, so the
        ' next is 0008.0324.
        Assert.Equal("0008.0324", InnerImExportBus.GetNewNumberInnerImExport(1, 3, 2024))
        ' Type 2 starts again at 0001 in April, although it used 0001.0324 in March.
        Assert.Equal("0001.0424", InnerImExportBus.GetNewNumberInnerImExport(2, 4, 2024))
        Assert.True(StockTransferBus.IsExistNumber("0012CK0324"))
        Assert.False(StockTransferBus.IsExistNumber("0013CK0324"))
        Assert.True(InnerImExportBus.IsExistNumber(1, "0007.0324"))
        ' 0007.0324 belongs to type 1 only, so type 2 does not find it.
        Assert.False(InnerImExportBus.IsExistNumber(2, "0007.0324"))
    End Sub

    <Fact>
    Public Sub VouchersAreListedAndSearchedInTheirMonth()
        Assert.Equal("Mr Binh", CType(StockTransferBus.ListByMonth_Year(3, 2024)(0), StockTransferEntity).ObjectName)
        Assert.Empty(StockTransferBus.ListByMonth_Year(4, 2024))
        ' "bars" appears only in the transfer line's description.
        Assert.Equal(1, StockTransferBus.SearchAll(3, 2024, "bars").Rows.Count)
        Assert.Equal(1, StockTransferBus.SearchByTotalAmount(3, 2024, "345").Rows.Count)
        Assert.Equal(0, StockTransferBus.SearchByObjectName(3, 2024, "Lan").Rows.Count)
        Assert.Equal({"R1"}, InnerImExportBus.ListByInnerImExTypeID_Month_Year(1, 3, 2024).Cast(Of InnerImExportEntity)().Select(Function(v) v.ID).ToArray())
        ' Among March's type-2 vouchers, only I1's description contains "site".
        Assert.Equal({"I1"}, Column(InnerImExportBus.SearchByDescription(2, 3, 2024, "site"), "ID"))
        ' I1, dated 10 March, is included, so the end date counts.
        Assert.Equal({"R1", "I1"}, Column(InnerImExportBus.ListInTimePeriod(#3/1/2024#, #3/10/2024#), "ID"))
        ' The amount comes back as a string.
        Assert.Equal("1300", InnerImExportBus.GetAmountByKey("R1"))
    End Sub

    <Fact>
    Public Sub LineSumsFollowTheAccounts()
        StockTransferDetailBus.AddNew(New StockTransferDetailEntity With {.ID = "T1b", .StockTransferID = "T1", .ProductID = "P2",
                                      .Quantity = 1, .Amount = 55, .ConvertedAmount = 55, .DebitAccount = "1561", .CreditAccount = "1562"})
        ' Debits to 1561 sum to 345 + 55 = 400.
        Assert.Equal(400.0, StockTransferDetailBus.GetSumDebitAmount("T1", "1561", Nothing, Nothing))
        ' Only T1b credits 1562; T1a credits 1561.
        Assert.Equal(55.0, StockTransferDetailBus.GetSumCreditAmount("T1", "1562", Nothing, Nothing))
        ' With "C01" as the third argument nothing matches, so the sum is 0.
        Assert.Equal(0.0, StockTransferDetailBus.GetSumCreditAmount("T1", "1562", "C01", Nothing))
        Assert.Equal(1300.0, InnerImExportDetailBus.GetSumDebitAmount("R1", "1521", Nothing, Nothing))
    End Sub

    <Fact>
    Public Sub DeletingAVoucherTakesItsLines()
        StockTransferBus.Delete(New StockTransferEntity With {.ID = "T1"})
        InnerImExportBus.Delete(New InnerImExportEntity With {.ID = "I1"})
        Assert.False(StockTransferBus.isExist("T1"))
        Assert.Empty(StockTransferDetailBus.GetListArr())
        ' Deleting I1 removes I1a and leaves R1's line.
        Assert.Equal({"R1a"}, InnerImExportDetailBus.GetListArr().Cast(Of InnerImExportDetailEntity)().Select(Function(d) d.ID).ToArray())
    End Sub

    <Fact>
    Public Sub TheStockCountVoucherOfAMonthIsFound()
        ' Update takes the whole entity, so every field is restated alongside the
        ' IsAdjustInventory flag.
        InnerImExportBus.Update(New InnerImExportEntity With {.ID = "R1", .InnerImExTypeID = 1, .Number = "0007.0324", .[Date] = #3/5/2024#,
                                .StoreID = "S1", .IsAdjustInventory = True})
        Assert.True(InnerImExportBus.IsAutoAdjustInventory(1, 3, 2024))
        ' R1 is type 1, so type 2 finds no flagged voucher in March.
        Assert.False(InnerImExportBus.IsAutoAdjustInventory(2, 3, 2024))
        Assert.Equal("R1", InnerImExportBus.GetItemAdjustInventory(1, 3, 2024).ID)
        ' Without a match, the result is an entity whose ID is Nothing, not Nothing itself.
        Assert.Null(InnerImExportBus.GetItemAdjustInventory(1, 4, 2024).ID)
    End Sub

    <Fact>
    Public Sub InnerTypesAreFoundByTheirNumber()
        Assert.True(InnerImExportTypeBus.isExist(1))
        ' Only types 1 and 2 were added.
        Assert.False(InnerImExportTypeBus.isExist(3))
    End Sub
End Class
