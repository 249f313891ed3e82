''' <summary>
''' Stock, cost and off-balance reports for February 2036, a year no other test class uses. Store
''' W1 opens 2036 with 10 of rice (G1, category C1) worth 1000 and takes in 5 for 500 in January
''' from production (credit 154); in February it takes in 10 rice for 1200 and 4 sugar (G2, C2)
''' for 400, issues 6 rice for 600 and sends 3 rice for 300 to W2; a March receipt falls outside.
''' Stores W1 and W2 form the store group SW.
''' </summary>
Public Class ReportStockTests
    ''' <summary>
    ''' Runs before each fact, because xUnit builds a new instance for every test, so every test
    ''' starts from the same emptied and reseeded tables; the prime-cost and off-balance tests add
    ''' their own rows on top of these.
    ''' </summary>
    Public Sub New()
        ' Clears every table the reports read, including the balance, voucher and off-balance
        ' tables that only some tests fill, so no row left by another test class can enter a
        ' total.
        Database.Empty("Product", "Store", "SummaryStore", "SummaryStore_Store", "Inventories", "Wip", "StockTransfer",
                       "StockTransferDetail", "InnerImExportType", "InnerImExport", "InnerImExportDetail", "OffBalanceItem",
                       "OffBalanceItemDetail", "AccBalance", "AccDt1Balance", "OtherTrans", "OtherTransDetail")
        ProductBus.AddNew(New ProductEntity With {.ID = "G1", .Name = "Rice", .CategoryID = "C1"})
        ProductBus.AddNew(New ProductEntity With {.ID = "G2", .Name = "Sugar", .CategoryID = "C2"})
        StoreBus.AddNew(New StoreEntity With {.ID = "W1", .Name = "North"})
        StoreBus.AddNew(New StoreEntity With {.ID = "W2", .Name = "South"})
        SummaryStoreBus.AddNew(New SummaryStoreEntity With {.ID = "SW", .Name = "All"})
        SummaryStore_StoreBus.AddNew(New SummaryStore_StoreEntity With {.SummaryStoreID = "SW", .StoreID = "W1"})
        SummaryStore_StoreBus.AddNew(New SummaryStore_StoreEntity With {.SummaryStoreID = "SW", .StoreID = "W2"})
        ' This year-opening row is the base of every February opening. No other store or product
        ' has one, so W2 and G2 start February at zero.
        InventoriesBus.AddNew(New InventoriesEntity With {.StoreID = "W1", .ProductID = "G1", .Year = 2036, .Quantity = 10, .Amount = 1000})
        ' Type 1 carries IsImport and its lines count as stock in. Type 2 leaves it unset and its
        ' lines count as stock out, as X1's 6/600 in W1's out column shows.
        InnerImExportTypeBus.AddNew(New InnerImExportTypeEntity With {.ID = 1, .Name = "Receipt", .IsImport = True})
        InnerImExportTypeBus.AddNew(New InnerImExportTypeEntity With {.ID = 2, .Name = "Issue"})
        ' Dated before the period, so it moves into February's opening: 10 + 5 = 15 and 1000 + 500
        ' = 1500. Its 500 credit to 154 also lowers that account's February opening in the
        ' prime-cost test.
        Inner("R0", 1, #1/10/2036#, "G1", 5, 500, "1561", "154")
        Inner("R1", 1, #2/5/2036#, "G1", 10, 1200, "1561", "154")
        ' A second line on R1, written directly because Inner gives each voucher exactly one line
        ' with the suffix "a". It puts G2 into the reports at 4/400 and adds 400 to R1's output
        ' from 154.
        InnerImExportDetailBus.AddNew(New InnerImExportDetailEntity With {.ID = "R1b", .InnerImExportID = "R1", .ProductID = "G2",
                                      .Quantity = 4, .Amount = 400, .ConvertedAmount = 400, .DebitAccount = "1561", .CreditAccount = "154"})
        ' The issue debits 621, so the production cost book shows it under that account, while the
        ' stock reports count its 6/600 as W1's out.
        Inner("X1", 2, #2/10/2036#, "G1", 6, 600, "621", "1561")
        ' Dated in March, outside every queried period, so none of the expected February figures
        ' includes its 1/100.
        Inner("R9", 1, #3/2/2036#, "G1", 1, 100, "1561", "154")
        ' Moves stock between the two members of SW. Per store it is 3/300 out of W1 and 3/300
        ' into W2; in reports that add the stores together it counts on both sides.
        StockTransferBus.AddNew(New StockTransferEntity With {.ID = "T1", .Number = "T1", .[Date] = #2/15/2036#, .FromStoreID = "W1", .ToStoreID = "W2"})
        StockTransferDetailBus.AddNew(New StockTransferDetailEntity With {.ID = "T1a", .StockTransferID = "T1", .ProductID = "G1",
                                      .Quantity = 3, .Amount = 300, .ConvertedAmount = 300, .DebitAccount = "1561", .CreditAccount = "1561"})
    End Sub

    ''' <summary>
    ''' Writes one header at W1 and a single line whose ID is the voucher ID plus "a" and whose
    ''' converted amount equals the amount. The voucher number is the ID, which is what the Number
    ''' columns show.
    ''' </summary>
    Private Shared Sub Inner(ByVal id As String, ByVal type As Integer, ByVal day As Date, ByVal product As String, ByVal quantity As Double,
                             ByVal amount As Double, ByVal debit As String, ByVal credit As String)
        InnerImExportBus.AddNew(New InnerImExportEntity With {.ID = id, .InnerImExTypeID = type, .Number = id, .[Date] = day, .StoreID = "W1"})
        InnerImExportDetailBus.AddNew(New InnerImExportDetailEntity With {.ID = id & "a", .InnerImExportID = id, .ProductID = product,
                                      .Quantity = quantity, .Amount = amount, .ConvertedAmount = amount, .DebitAccount = debit, .CreditAccount = credit})
    End Sub

    ''' <summary>
    ''' Posts a type-1 general voucher with one VND line; the prime-cost test uses it to move
    ''' amounts between 154 and 621, 622 and 627.
    ''' </summary>
    Private Shared Sub Voucher(ByVal id As String, ByVal day As Date, ByVal amount As Double, ByVal debit As String, ByVal credit As String)
        OtherTransBus.AddNew(New OtherTransEntity With {.ID = id, .TransTypeID = 1, .Number = id, .[Date] = day})
        OtherTransDetailBus.AddNew(New OtherTransDetailEntity With {.ID = id & "a", .OtherTransID = id, .CurrencyID = "VND",
                                   .Amount = amount, .ConvertedAmount = amount, .DebitAccount = debit, .CreditAccount = credit})
    End Sub

    ''' <summary>
    ''' Writes an item at W1 with one VND line. Debit or credit may be Nothing, so a line can be
    ''' one-sided: B2 passes only a credit of 002 and the reports count it as out.
    ''' </summary>
    Private Shared Sub OffBalance(ByVal id As String, ByVal type As Integer, ByVal day As Date, ByVal product As String,
                                  ByVal quantity As Double, ByVal amount As Double, ByVal debit As String, ByVal credit As String)
        OffBalanceItemBus.AddNew(New OffBalanceItemEntity With {.ID = id, .OffBalanceTypeID = type, .Number = id, .[Date] = day, .StoreID = "W1"})
        OffBalanceItemDetailBus.AddNew(New OffBalanceItemDetailEntity With {.ID = id & "a", .OffBalanceItemID = id, .ProductID = product,
                                       .Quantity = quantity, .CurrencyID = "VND", .Amount = amount, .ConvertedAmount = amount,
                                       .DebitAccount = debit, .CreditAccount = credit})
    End Sub

    ' The rows, each as its columns' values joined with "/".
    Private Shared Function Rows(ByVal table As DataTable, ByVal ParamArray columns() As String) As String
        ' Formats with the invariant culture, so numbers print the same on any machine. A null or
        ' DBNull cell becomes an empty string, which is why an opening row without a voucher
        ' number prints as "/15/1500".
        Return String.Join(" ", table.Rows.Cast(Of DataRow)().Select(Function(r) String.Join("/",
            columns.Select(Function(c) Convert.ToString(r(c), System.Globalization.CultureInfo.InvariantCulture)))))
    End Function

    ''' <summary>
    ''' Column order shared by the stock and off-balance assertions: the group, then a quantity and
    ''' amount pair for opening, in, out and closing. Each closing equals opening + in - out.
    ''' </summary>
    Private Shared ReadOnly Figures() As String = {"GroupID", "OpeningQuantity", "OpeningAmount", "InQuantity", "InAmount",
                                                   "OutQuantity", "OutAmount", "ClosingQuantity", "ClosingAmount"}

    <Fact>
    Public Sub InventoryReportsGiveOpeningInOutAndClosingByTheirGroup()
        Dim detail As DataTable = ReportBus.TableRpt_InventoryDetail_Store_All(#2/1/2036#, #2/29/2036#)
        Assert.Equal("W1/G1/W1 W1/G2/W1 W2/G1/W2", Rows(detail, "GroupID", "ProductID", "StoreID"))
        ' W1/G1 traces as opening 15/1500, in 10/1200 from R1, and out 9/900 from X1's 6/600 plus
        ' T1's 3/300. That gives a closing of 25 - 9 = 16 and 2700 - 900 = 1800.
        Assert.Equal("W1/15/1500/10/1200/9/900/16/1800 W1/0/0/4/400/0/0/4/400 W2/0/0/3/300/0/0/3/300", Rows(detail, Figures))
        ' With the stores added together, G1's in is 13/1500: R1's 10/1200 plus the 3/300 arriving
        ' at W2. Out still holds the transfer's 3/300, so closing is 15 + 13 - 9 = 19 and 1500 +
        ' 1500 - 900 = 2100.
        Assert.Equal("G1/15/1500/13/1500/9/900/19/2100 G2/0/0/4/400/0/0/4/400",
                     Rows(ReportBus.TableRpt_InventorySummary_Product_All(#2/1/2036#, #2/29/2036#), Figures))
        Assert.Equal("G1/15/1500/13/1500/9/900/19/2100 G2/0/0/4/400/0/0/4/400",
                     Rows(ReportBus.TableRpt_ItemSummaryBook(#2/1/2036#, #2/29/2036#), Figures))
        ' Only products of category C2 enter the filtered summary, here just G2.
        Assert.Equal("C2/0/0/4/400/0/0/4/400", Rows(ReportBus.TableRpt_InventorySummary_Category_Some(#2/1/2036#, #2/29/2036#, "C2"), Figures))
        ' When filtered by store, the group name is the store's name, and W2 closes at the 3 it
        ' received.
        Assert.Equal("South/3", Rows(ReportBus.TableRpt_InventorySummary_Store_Some(#2/1/2036#, #2/29/2036#, "W2"), "GroupName", "ClosingQuantity"))
        Assert.Equal("G1/W1 G1/W2", Rows(ReportBus.TableRpt_InventoryDetail_Product_Some(#2/1/2036#, #2/29/2036#, "G1"), "GroupID", "StoreID"))
        ' Grouped under SW, each product sums its member stores: G1 closes at 16 in W1 plus 3 in
        ' W2.
        Assert.Equal("SW/G1/19 SW/G2/4", Rows(ReportBus.TableRpt_InventorySummary_SummaryStore_Some(#2/1/2036#, #2/29/2036#, "SW"),
                                              "GroupID", "ProductID", "ClosingQuantity"))
        ' An unknown summary store yields an empty table, not an error.
        Assert.Empty(ReportBus.TableRpt_InventorySummary_SummaryStore_Some(#2/1/2036#, #2/29/2036#, "XX").Rows)
    End Sub

    <Fact>
    Public Sub ReceiptAndIssueListsTakeTheLinesOfThePeriod()
        ' The transfer is W2's only receipt, so it is listed under voucher T1.
        Assert.Equal("W2/T1/G1/3/300", Rows(ReportBus.TableRpt_ImportDetail_Store_Some(#2/1/2036#, #2/29/2036#, "W2"),
                                            "GroupID", "VoucherID", "ProductID", "Quantity", "Amount"))
        ' Only February lines count: R0 and R9 fall outside the period, and R1's two lines split
        ' between C1 and C2.
        Assert.Equal("C1/R1/10 C1/T1/3 C2/R1/4", Rows(ReportBus.TableRpt_ImportDetail_Category_All(#2/1/2036#, #2/29/2036#),
                                                      "GroupID", "Number", "Quantity"))
        ' G1's out lines are X1's issue and the transfer out of W1; receipts such as R1 do not
        ' appear.
        Assert.Equal("G1/X1/6/600 G1/T1/3/300", Rows(ReportBus.TableRpt_ExportDetail_Product_All(#2/1/2036#, #2/29/2036#),
                                                     "GroupID", "Number", "Quantity", "Amount"))
    End Sub

    <Fact>
    Public Sub StockBooksCarryTheBalanceFromTheOpeningThroughEachMovement()
        ' Each row holds the balance after its movement: 15/1500, then +10/1200 to 25/2700, -6/600
        ' to 19/2100 and -3/300 to 16/1800. Only W1's movements of G1 appear.
        Assert.Equal("/15/1500 R1/25/2700 X1/19/2100 T1/16/1800",
                     Rows(ReportBus.TableRpt_ProductDetailBook_Some(#2/1/2036#, #2/29/2036#, "W1_G1", "en"), "Number", "Quantity", "Amount"))
        ' For each store and product, the card starts with an opening row and adds one row per
        ' movement, so W1/G2 and W2/G1 open at 0.
        Assert.Equal("W1/G1/15 W1/G1/25 W1/G1/19 W1/G1/16 W1/G2/0 W1/G2/4 W2/G1/0 W2/G1/3",
                     Rows(ReportBus.TableRpt_StockCard_All(#2/1/2036#, #2/29/2036#, "en"), "StoreID", "ProductID", "Quantity"))
        ' All stores together: the transfer comes in to W2 before it goes out of W1.
        Assert.Equal("G1/15 G1/25 G1/19 G1/22 G1/19 G2/0 G2/4",
                     Rows(ReportBus.TableRpt_ItemDetailBook(#2/1/2036#, #2/29/2036#), "ProductID", "Quantity"))
    End Sub

    <Fact>
    Public Sub PrimeCostFollowsWorkInProgressAndTheFinishedOutput()
        ' 154 opens 2036 at 300 and takes 800 of materials in January; R0 and R1 take out 500 and 1600.
        AccBalanceBus.AddNew(New AccBalanceEntity With {.AccountID = "154", .CurrencyID = "VND", .Year = 2036, .OpenDebitVND = 300})
        Voucher("V1", #1/20/2036#, 800, "154", "621")
        Voucher("V2", #2/12/2036#, 700, "154", "621")
        Voucher("V3", #2/12/2036#, 300, "154", "622")
        Voucher("V4", #2/13/2036#, 200, "154", "627")
        ' January's row becomes G1's opening WIP of 200, and February's row becomes its closing
        ' WIP of 50, even though that row is kept at W2.
        WipBus.AddNew(New WipEntity With {.StoreID = "W1", .ProductID = "G1", .Year = 2036, .Month = 1, .Amount = 200})
        WipBus.AddNew(New WipEntity With {.StoreID = "W2", .ProductID = "G1", .Year = 2036, .Month = 2, .Amount = 50})
        ' Opening is 300 + 800 - 500 = 600. Output is R1's 1200 + 400 = 1600. Closing is 600 + 700
        ' + 300 + 200 - 1600 = 200.
        Assert.Equal("600/700/300/200/0/1600/200", Rows(ReportBus.TableRpt_PrimeCostGeneral(2, 2036), "OpeningAmount", "MaterialAmount",
                     "LabourAmount", "OverheadAmount", "OtherAmount", "OutputAmount", "ClosingAmount"))
        Dim columns() As String = {"ProductID", "OpeningWip", "Quantity", "Amount", "ClosingWip", "CostAmount", "UnitCost"}
        Assert.Equal("G1/200/10/1200/50/1050/120 G2/0/4/400/0/400/100", Rows(ReportBus.TableRpt_PrimeCostDetail_All(2, 2036), columns))
        ' G2 has no work in progress, so its cost is its 400 and its unit cost is 400 / 4 = 100.
        ' Filtering on G2 returns just that row.
        Assert.Equal("G2/0/4/400/0/400/100", Rows(ReportBus.TableRpt_PrimeCostDetail_Some("G2", 2, 2036), columns))
        Dim book As DataTable = ReportBus.TableRpt_ProductionCostBook(#2/1/2036#, #2/29/2036#)
        ' Balances are debit minus credit and run in date order. 154 falls from 600 by R1's 400
        ' and 1200 to -1000, then rises by V2, V3 and V4 to 200, matching the general report's
        ' closing. 621 opens at -800 from V1's January credit.
        Assert.Equal("154//600 154/R1/200 154/R1/-1000 154/V2/-300 154/V3/0 154/V4/200 621//-800 621/X1/-200 621/V2/-900 622//0 622/V3/-300 627//0 627/V4/-200",
                     Rows(book, "AccountID", "Number", "BalanceVND"))
    End Sub

    <Fact>
    Public Sub OffBalanceReportsTakeTheItemsOfTheirTypeAndTheOffBalanceAccounts()
        ' Account 002 opens 2036 at 100; type 1 takes rice in (debit 002) and gives some back, type 2 takes sugar in on 003.
        AccBalanceBus.AddNew(New AccBalanceEntity With {.AccountID = "002", .CurrencyID = "VND", .Year = 2036, .OpenDebitVND = 100, .OpenDebitCurrency = 100})
        ' Dated before the period, so 002's February opening is 100 + 500 = 600 and W1's type-1
        ' stock opens at 5/500.
        OffBalance("B0", 1, #1/20/2036#, "G1", 5, 500, "002", Nothing)
        OffBalance("B1", 1, #2/8/2036#, "G1", 10, 1000, "002", Nothing)
        ' Credits 002, so it counts as 4/400 out, leaving 5 + 10 - 4 = 11 worth 1100.
        OffBalance("B2", 1, #2/18/2036#, "G1", 4, 400, Nothing, "002")
        ' Type 2 on account 003, so it stays out of every type-1 figure.
        OffBalance("B3", 2, #2/9/2036#, "G2", 3, 300, "003", Nothing)
        Assert.Equal("W1/5/500/10/1000/4/400/11/1100", Rows(ReportBus.TableRpt_OffBalanceInventoryDetail_Store_All(#2/1/2036#, #2/29/2036#, 1), Figures))
        Assert.Equal("G2/0/0/3/300/0/0/3/300", Rows(ReportBus.TableRpt_OffBalanceInventorySummary_Product_Some(#2/1/2036#, #2/29/2036#, "G2", 2), Figures))
        ' G2 moved only under type 2, so asking for type 1 finds nothing.
        Assert.Empty(ReportBus.TableRpt_OffBalanceInventorySummary_Product_Some(#2/1/2036#, #2/29/2036#, "G2", 1).Rows)
        ' 002's balance runs 600, then +1000 from B1 to 1600, then -400 from B2 to 1200.
        Assert.Equal("002//600 002/B1/1600 002/B2/1200",
                     Rows(ReportBus.TableRpt_OffBalanceDetailBook_Some(#2/1/2036#, #2/29/2036#, "002", "VND", "en"), "AccountID", "Number", "Balance"))
        ' Each row keeps closing = opening + debit - credit: 600 + 1000 - 400 = 1200 for 002, and
        ' 0 + 300 = 300 for 003.
        Assert.Equal("002/600/1000/400/1200 003/0/300/0/300", Rows(ReportBus.TableRpt_OffBalanceSummaryBook_All(#2/1/2036#, #2/29/2036#, "VND", "en"),
                     "AccountID", "OpeningVND", "DebitVND", "CreditVND", "ClosingVND"))
        ' Every balance and line is in VND, so the USD book for 002 is empty.
        Assert.Empty(ReportBus.TableRpt_OffBalanceSummaryBook_Some(#2/1/2036#, #2/29/2036#, "002", "USD", "en").Rows)
    End Sub
End Class
