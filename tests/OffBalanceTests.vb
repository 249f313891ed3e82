''' <summary>
''' Off-balance items and the links of vouchers to purchase and inner import/export lines. June
''' 2031: store OBW1 takes in rice and bran for Tan Long (B1, 0041/0631) and shrimp for Minh Phu
''' (B2, 0042/0631), and gives rice back (B3, type 2). Vouchers OBP1 and OBP2 pay purchase lines of
''' OI1 and OI2 and the line of inner voucher OX1.
''' </summary>
Public Class OffBalanceTests
    ''' <summary>
    ''' xUnit creates a fresh instance for each Fact, so this constructor runs before every test. It
    ''' empties every table the tests read or write and then rebuilds the same fixture. A test can
    ''' therefore update or delete rows without changing what the next test sees. Emptying has to
    ''' come first, because leftover rows would shift the counts, sums and new numbers the tests
    ''' expect.
    ''' </summary>
    Public Sub New()
        Database.Empty("OffBalanceItemType", "OffBalanceItem", "OffBalanceItemDetail", "OtherTrans_impdt", "OtherTrans_imexpdt",
                       "Import", "ImportDetail", "InnerImExport", "InnerImExportDetail", "OtherTrans", "Account")
        ' A PrefixYearMonth setting left in Config changes what GetNewNumberOffBalanceItem returns
        ' (with "00" the month-year suffix is dropped). It is removed before every test, not only
        ' at the end of the test that sets it.
        ConfigBus.Delete(New ConfigEntity With {.Name = "PrefixYearMonth"})
        ' Types 1 and 2 must exist before the items that refer to them, and the lists and searches
        ' below filter by this type ID.
        OffBalanceItemTypeBus.AddNew(New OffBalanceItemTypeEntity With {.ID = 1, .Name = "Held for others"})
        OffBalanceItemTypeBus.AddNew(New OffBalanceItemTypeEntity With {.ID = 2, .Name = "Given back"})
        ' All three items go to store OBW1 through the Item helper. B1 and B2 are type 1 and B3 is
        ' type 2. Numbers are counted per type and month, so B3 can use count 0001 without
        ' clashing with the type 1 numbers.
        Item("B1", 1, "0041/0631", #6/3/2031#, "Tan Long", "Rice held")
        Item("B2", 1, "0042/0631", #6/20/2031#, "Minh Phu", "Shrimp on consignment")
        Item("B3", 2, "0001/0631", #6/25/2031#, "Tan Long", "Rice back")
        ' B1 gets two debit lines on "002": quantities 100 + 20 = 120 and amounts 5,000,000 +
        ' 1,000,000 = 6,000,000. B2a debits "003" with 900,000, and B3a credits "002" with
        ' 2,000,000, so "002" nets to 6,000,000 − 2,000,000 = 4,000,000.
        Line("B1a", "B1", 100, 5000000, "002", Nothing, "rice")
        Line("B1b", "B1", 20, 1000000, "002", Nothing, "bran")
        Line("B2a", "B2", 30, 900000, "003", Nothing, "shrimp")
        Line("B3a", "B3", 40, 2000000, Nothing, "002", "rice")

        ' Import OI1 has lines of 1000 and 400, OI2 has one line of 700, and inner voucher OX1 has
        ' one line of 300. The link tests use only their detail IDs and header IDs.
        ImportBus.AddNew(New ImportEntity With {.ID = "OI1", .ImportTypeID = 1, .Number = "0001N0631", .[Date] = #6/2/2031#})
        ImportBus.AddNew(New ImportEntity With {.ID = "OI2", .ImportTypeID = 1, .Number = "0002N0631", .[Date] = #6/4/2031#})
        ImportDetailBus.AddNew(New ImportDetailEntity With {.ID = "OI1a", .ImportID = "OI1", .Amount = 1000})
        ImportDetailBus.AddNew(New ImportDetailEntity With {.ID = "OI1b", .ImportID = "OI1", .Amount = 400})
        ImportDetailBus.AddNew(New ImportDetailEntity With {.ID = "OI2a", .ImportID = "OI2", .Amount = 700})
        InnerImExportBus.AddNew(New InnerImExportEntity With {.ID = "OX1", .InnerImExTypeID = 1, .Number = "0001X0631", .[Date] = #6/5/2031#})
        InnerImExportDetailBus.AddNew(New InnerImExportDetailEntity With {.ID = "OX1a", .InnerImExportID = "OX1", .Amount = 300})
        ' Both vouchers are type 2 and fall in the same month. OBP2's later day puts it outside
        ' the period queried in the link test.
        OtherTransBus.AddNew(New OtherTransEntity With {.ID = "OBP1", .TransTypeID = 2, .Number = "0001/0631", .[Date] = #6/10/2031#})
        OtherTransBus.AddNew(New OtherTransEntity With {.ID = "OBP2", .TransTypeID = 2, .Number = "0002/0631", .[Date] = #6/28/2031#})
        ' Links are keyed by the pair of line ID and voucher ID. OI1a is paid 300 by OBP1 and 200
        ' by OBP2, a progressive total of 500. OI1b gets 400 from OBP1 only, and OI2a gets 700
        ' from OBP2 only.
        OtherTrans_impdtBus.AddNew(New OtherTrans_impdtEntity With {.ImportDetailID = "OI1a", .OtherTransID = "OBP1", .Amount = 300})
        OtherTrans_impdtBus.AddNew(New OtherTrans_impdtEntity With {.ImportDetailID = "OI1b", .OtherTransID = "OBP1", .Amount = 400})
        OtherTrans_impdtBus.AddNew(New OtherTrans_impdtEntity With {.ImportDetailID = "OI1a", .OtherTransID = "OBP2", .Amount = 200})
        OtherTrans_impdtBus.AddNew(New OtherTrans_impdtEntity With {.ImportDetailID = "OI2a", .OtherTransID = "OBP2", .Amount = 700})
        ' Inner line OX1a is paid 100 by OBP1 and 150 by OBP2, a total of 250, so each voucher
        ' links to both kinds of line.
        OtherTrans_imexpdtBus.AddNew(New OtherTrans_imexpdtEntity With {.ImexpDetailID = "OX1a", .OtherTransID = "OBP1", .Amount = 100})
        OtherTrans_imexpdtBus.AddNew(New OtherTrans_imexpdtEntity With {.ImexpDetailID = "OX1a", .OtherTransID = "OBP2", .Amount = 150})
    End Sub

    ''' <summary>
    ''' Every item is placed in store OBW1, the store the quantity checks ask about; any other store
    ''' yields a quantity of 0.
    ''' </summary>
    Private Shared Sub Item(ByVal id As String, ByVal type As Integer, ByVal number As String, ByVal day As Date,
                            ByVal objectName As String, ByVal description As String)
        OffBalanceItemBus.AddNew(New OffBalanceItemEntity With {.ID = id, .OffBalanceTypeID = type, .Number = number, .[Date] = day,
                                 .StoreID = "OBW1", .ObjectName = objectName, .Description = description})
    End Sub

    ''' <summary>
    ''' Every line uses product OBG1 and copies Amount into ConvertedAmount. Each fixture line
    ''' passes one of debit or credit account and Nothing for the other.
    ''' </summary>
    Private Shared Sub Line(ByVal id As String, ByVal itemID As String, ByVal quantity As Double, ByVal amount As Double,
                            ByVal debit As String, ByVal credit As String, ByVal description As String)
        OffBalanceItemDetailBus.AddNew(New OffBalanceItemDetailEntity With {.ID = id, .OffBalanceItemID = itemID, .ProductID = "OBG1",
                                       .Quantity = quantity, .Amount = amount, .ConvertedAmount = amount, .DebitAccount = debit,
                                       .CreditAccount = credit, .Description = description})
    End Sub

    ''' <summary>
    ''' Joins the column's values in the order the rows come back, so each assertion also fixes the
    ''' row order; an empty table gives "".
    ''' </summary>
    Private Shared Function IDs(ByVal table As DataTable, Optional ByVal column As String = "ID") As String
        Return String.Join(",", table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(column))))
    End Function

    <Fact>
    Public Sub ItemListsAndLookUps()
        ' This list call returns entities rather than a DataTable, hence the cast instead of IDs.
        ' B3 is left out by its type.
        Assert.Equal("B1,B2", String.Join(",", OffBalanceItemBus.ListByOffBalanceTypeID_Month_Year(1, 6, 2031).Cast(Of OffBalanceItemEntity)().Select(Function(e) e.ID)))
        Assert.Equal("B3", IDs(OffBalanceItemBus.ListByYear_OffBalanceTypeID(2031, 2)))
        ' B2's day equals the period's end day and B2 is still listed, so both ends are inclusive;
        ' B3 falls after the end.
        Assert.Equal("B1,B2", IDs(OffBalanceItemBus.ListInTimePeriod(#6/1/2031#, #6/20/2031#)))
        Assert.Equal("Minh Phu", OffBalanceItemBus.GetItemByKey("B2").ObjectName)
        Assert.Equal(3, OffBalanceItemBus.GetListHash().Count)
        Assert.True(OffBalanceItemBus.isExist("B3"))
        ' An unknown key gives Nothing rather than throwing.
        Assert.Null(OffBalanceItemBus.GetItemByKey("B9"))
        ' Moving B2 into the following month takes it out of the period checked below. Save with
        ' the new ID B4 adds an item, and deleting B3 leaves B4 as the only type 2 item.
        OffBalanceItemBus.Update(New OffBalanceItemEntity With {.ID = "B2", .OffBalanceTypeID = 1, .Number = "0042/0631",
                                 .[Date] = #7/1/2031#, .StoreID = "OBW1", .ObjectName = "Minh Phu"})
        OffBalanceItemBus.Save(New OffBalanceItemEntity With {.ID = "B4", .OffBalanceTypeID = 2, .Number = "0002/0631", .[Date] = #6/30/2031#})
        OffBalanceItemBus.Delete(New OffBalanceItemEntity With {.ID = "B3"})
        Assert.Equal("B4", IDs(OffBalanceItemBus.ListByYear_OffBalanceTypeID(2031, 2)))
        ' B2 has left the month and B3 is gone, so only B1 and B4 remain in the period.
        Assert.Equal("B1,B4", IDs(OffBalanceItemBus.ListInTimePeriod(#6/1/2031#, #6/30/2031#)))
    End Sub

    <Fact>
    Public Sub SearchesLookInOneTypeAndMonth()
        ' Every search takes a type, a month and a year before the text, and only items matching
        ' all three are searched.
        Assert.Equal("B2", IDs(OffBalanceItemBus.SearchByNumber(1, 6, 2031, "0042")))
        Assert.Equal("B1", IDs(OffBalanceItemBus.SearchByObjectName(1, 6, 2031, "Tan")))
        ' The same text finds B1 under type 1 and B3 under type 2, because the type argument
        ' narrows the search.
        Assert.Equal("B3", IDs(OffBalanceItemBus.SearchByObjectName(2, 6, 2031, "Tan")))
        Assert.Equal("B2", IDs(OffBalanceItemBus.SearchByDate(1, 6, 2031, #6/20/2031#)))
        ' The total searched is the sum of B1's lines, 5,000,000 + 1,000,000 = 6,000,000, passed
        ' as text.
        Assert.Equal("B1", IDs(OffBalanceItemBus.SearchByTotalAmount(1, 6, 2031, "6000000")))
        ' A detail amount matches one line's amount, here B2a's 900,000, not a total.
        Assert.Equal("B2", IDs(OffBalanceItemBus.SearchByDetailAmount(1, 6, 2031, "900000")))
        Assert.Equal("B2", IDs(OffBalanceItemBus.SearchByDescription(1, 6, 2031, "Shrimp")))
        Assert.Equal("B1", IDs(OffBalanceItemBus.SearchByDetailDescription(1, 6, 2031, "bran")))
        ' "r" occurs in the text of both type 1 items, and B3 is left out by its type.
        Assert.Equal("B1,B2", IDs(OffBalanceItemBus.SearchAll(1, 6, 2031, "r")))
        ' No item falls in month 7, so the result is empty and IDs returns "".
        Assert.Equal("", IDs(OffBalanceItemBus.SearchAll(1, 7, 2031, "r")))
    End Sub

    <Fact>
    Public Sub StatusNumberCheckAndQuantity()
        ' Number checks are per type: B2's number exists under type 1 but not under type 2.
        Assert.True(OffBalanceItemBus.IsExistNumber(1, "0042/0631"))
        Assert.False(OffBalanceItemBus.IsExistNumber(2, "0042/0631"))
        ' 120 is B1's line quantities, 100 + 20, for product OBG1 in store OBW1.
        Assert.Equal(120.0, GlobalBus.GetQuantityByOffBalanceItemID("OBG1", "OBW1", "B1"))
        Assert.Equal(0.0, GlobalBus.GetQuantityByOffBalanceItemID("OBG1", "OBW2", "B1"))
        ' With status 0, B1 leaves the active lists and its quantity is reported as 0.
        OffBalanceItemBus.UpdateStatus("B1", 0)
        Assert.Equal("B2,B3", IDs(OffBalanceItemBus.GetTableListActive()))
        Assert.Equal(2, OffBalanceItemBus.GetArrListActive().Count)
        Assert.Equal(0.0, GlobalBus.GetQuantityByOffBalanceItemID("OBG1", "OBW1", "B1"))
    End Sub

    <Fact>
    Public Sub NewNumbersCountOnInTheirTypeAndMonth()
        ' The next number is the highest count in the type and month plus one. 0042 gives 0043 for
        ' type 1, and 0001 gives 0002 for type 2. A month with no items starts again at 0001 with
        ' its own suffix.
        Assert.Equal("0043/0631", OffBalanceItemBus.GetNewNumberOffBalanceItem(1, 6, 2031))
        Assert.Equal("0002/0631", OffBalanceItemBus.GetNewNumberOffBalanceItem(2, 6, 2031))
        Assert.Equal("0001/0731", OffBalanceItemBus.GetNewNumberOffBalanceItem(1, 7, 2031))
        ' With PrefixYearMonth set to "00", the suffix is left off and only the count is returned.
        ConfigBus.Save(New ConfigEntity With {.Name = "PrefixYearMonth", .Value = "00"})
        Assert.Equal("0043", OffBalanceItemBus.GetNewNumberOffBalanceItem(1, 6, 2031))
        ' The setting is removed again so it does not reach later tests; the constructor also
        ' removes it.
        ConfigBus.Delete(New ConfigEntity With {.Name = "PrefixYearMonth"})
    End Sub

    <Fact>
    Public Sub ItemLinesAndTheirSums()
        Assert.Equal("B1a,B1b", IDs(OffBalanceItemDetailBus.ListByOffBalanceItemID("B1")))
        ' Sums the Amount of B1's lines debited to "002": 5,000,000 + 1,000,000. The last two
        ' arguments filter further: "K1" matches no line and gives 0, while "" behaves the same as
        ' Nothing.
        Assert.Equal(6000000.0, OffBalanceItemDetailBus.GetSumDebitAmount("B1", "002", Nothing, Nothing))
        Assert.Equal(0.0, OffBalanceItemDetailBus.GetSumDebitAmount("B1", "002", "K1", Nothing))
        Assert.Equal(6000000.0, OffBalanceItemDetailBus.GetSumDebitAmount("B1", "002", "", ""))
        ' On the credit side, B3a's 2,000,000 is the only line on "002".
        Assert.Equal(2000000.0, OffBalanceItemDetailBus.GetSumCreditAmount("B3", "002", Nothing, Nothing))
        ' B1b drops to quantity 10 and amount 500,000, so B1's quantity becomes 100 + 10 = 110.
        OffBalanceItemDetailBus.Update(New OffBalanceItemDetailEntity With {.ID = "B1b", .OffBalanceItemID = "B1", .ProductID = "OBG1",
                                       .Quantity = 10, .Amount = 500000, .DebitAccount = "002"})
        Assert.Equal(500000.0, OffBalanceItemDetailBus.GetItemByKey("B1b").Amount)
        Assert.Equal(110.0, GlobalBus.GetQuantityByOffBalanceItemID("OBG1", "OBW1", "B1"))
        ' Removing B2a and then all of B1's lines leaves only B3a. The three item headers stay, as
        ' the item count shows.
        OffBalanceItemDetailBus.Delete(New OffBalanceItemDetailEntity With {.ID = "B2a"})
        OffBalanceItemDetailBus.DeleteByOffBalanceItemID("B1")
        Assert.Equal("B3a", IDs(OffBalanceItemDetailBus.GetListTable()))
        Assert.Equal(3, OffBalanceItemBus.GetListArr().Count)
    End Sub

    <Fact>
    Public Sub LinesCountInTheBalancesAndTheTrialBalance()
        ' The constructor empties Account, so the two accounts are added here for the balance and
        ' the trial balance to report.
        AccountBus.AddNew(New AccountEntity With {.ID = "002", .Name = "Goods held"})
        AccountBus.AddNew(New AccountEntity With {.ID = "003", .Name = "Consigned goods"})
        ' The "002" balance at month end is 6,000,000 debited by B1's lines less 2,000,000
        ' credited by B3a, returned as text with two decimals. "003" holds only B2a's 900,000.
        Assert.Equal("4000000.00", GlobalBus.getBalanceObjectByString("002", Nothing, Nothing, Nothing, #6/30/2031#))
        Assert.Equal("900000.00", GlobalBus.getBalanceObjectByString("003", Nothing, Nothing, Nothing, #6/30/2031#))
        Dim trial As DataTable = ReportBus.TableRpt_TrialBalance(#6/1/2031#, #6/30/2031#, "en", False, False, False)
        ' The LIKE filter keeps just the two fixture accounts. Each row shows debit, credit and
        ' closing debit for the month, for example 6,000,000 − 2,000,000 = 4,000,000 for "002".
        Assert.Equal("002:6000000/2000000/4000000 003:900000/0/900000", String.Join(" ", trial.Select("AccountID LIKE '00%'").Select(
            Function(r) r("AccountID") & ":" & r("Debit") & "/" & r("Credit") & "/" & r("ClosingDebit"))))
    End Sub

    <Fact>
    Public Sub ItemTypes()
        ' Type 1 can be deleted even though B1 and B2 still refer to it; afterwards only types 2
        ' and 3 are listed.
        OffBalanceItemTypeBus.Update(New OffBalanceItemTypeEntity With {.ID = 2, .Name = "Released"})
        OffBalanceItemTypeBus.Save(New OffBalanceItemTypeEntity With {.ID = 3, .Name = "Lost"})
        OffBalanceItemTypeBus.Delete(New OffBalanceItemTypeEntity With {.ID = 1})
        Assert.Equal("Released", OffBalanceItemTypeBus.GetItemByKey(2).Name)
        Assert.Equal("2,3", IDs(OffBalanceItemTypeBus.GetListTable()))
        Assert.False(OffBalanceItemTypeBus.isExist(1))
    End Sub

    <Fact>
    Public Sub VouchersPayPurchaseAndInnerLines()
        ' The progressive amount adds up all links of a line across vouchers. OI1a has 300 + 200 =
        ' 500, OX1a has 100 + 150 = 250, and a line with no links gives 0.
        Assert.Equal(500.0, OtherTrans_impdtBus.GetProgressiveAmountByImportDetailID("OI1a"))
        Assert.Equal(250.0, OtherTrans_imexpdtBus.GetProgressiveAmountByImexpDetailID("OX1a"))
        Assert.Equal(0.0, OtherTrans_impdtBus.GetProgressiveAmountByImportDetailID("OI9"))
        Assert.Equal("OI1a,OI1b", IDs(OtherTrans_impdtBus.ListImportByOtherTransID("OBP1"), "ImportDetailID"))
        Assert.Equal("OX1a", IDs(OtherTrans_imexpdtBus.ListInnerImExportByOtherTransID("OBP2"), "ImexpDetailID"))
        ' This list merges a voucher's import lines and inner lines under one DetailID column.
        ' OBP1 links OI1a, OI1b and OX1a, and the call through the other bus gives OBP2's OI1a,
        ' OI2a and OX1a.
        Assert.Equal("OI1a,OI1b,OX1a", IDs(OtherTrans_impdtBus.ListDetailByOtherTransID("OBP1"), "DetailID"))
        Assert.Equal("OI1a,OI2a,OX1a", IDs(OtherTrans_imexpdtBus.ListDetailByOtherTransID("OBP2"), "DetailID"))
        ' The period is read from the vouchers' dates. OBP1 falls inside with its two import
        ' links, and OBP2 falls after the end.
        Assert.Equal("OBP1,OBP1", IDs(OtherTrans_impdtBus.ListInTimePeriod(#6/1/2031#, #6/10/2031#), "OtherTransID"))
        Assert.Equal(2, OtherTrans_imexpdtBus.GetListHash().Count)
        ' Raising OBP2's part of OI1a from 200 to 250 gives 300 + 250 = 550. Save on the existing
        ' pair (OX1a, OBP1) replaces 100 with 50 rather than adding a row, giving 50 + 150 = 200.
        OtherTrans_impdtBus.Update(New OtherTrans_impdtEntity With {.ImportDetailID = "OI1a", .OtherTransID = "OBP2", .Amount = 250})
        OtherTrans_imexpdtBus.Save(New OtherTrans_imexpdtEntity With {.ImexpDetailID = "OX1a", .OtherTransID = "OBP1", .Amount = 50})
        Assert.Equal(550.0, OtherTrans_impdtBus.GetProgressiveAmountByImportDetailID("OI1a"))
        Assert.Equal(200.0, OtherTrans_imexpdtBus.GetProgressiveAmountByImexpDetailID("OX1a"))
        ' Keys given in lower case still match.
        Assert.True(OtherTrans_impdtBus.isExist("oi1a", "obp2"))
        Assert.Equal(250.0, OtherTrans_impdtBus.GetItemByKey("OI1a", "OBP2").Amount)
    End Sub

    <Fact>
    Public Sub DeletesByVoucherAndByImport()
        ' After these deletes, OI1a keeps only OBP2's 200, and OX1a keeps only OBP1's 100.
        OtherTrans_impdtBus.DeleteByOtherTransID("OBP1")
        OtherTrans_imexpdtBus.DeleteByOtherTransID("OBP2")
        Assert.Equal(200.0, OtherTrans_impdtBus.GetProgressiveAmountByImportDetailID("OI1a"))
        Assert.Equal(100.0, OtherTrans_imexpdtBus.GetProgressiveAmountByImexpDetailID("OX1a"))
        Assert.Equal("OI1a,OI2a", IDs(OtherTrans_impdtBus.GetListTable(), "ImportDetailID"))
        ' Deleting by import removes the links of every line of OI1, leaving only OI2a's link.
        OtherTrans_impdtBus.DeleteByImportID("OI1")
        Assert.Equal("OI2a", IDs(OtherTrans_impdtBus.GetListTable(), "ImportDetailID"))
        ' Removing the last links leaves both link tables empty.
        OtherTrans_imexpdtBus.DeleteByInnerImExportID("OX1")
        OtherTrans_impdtBus.Delete(New OtherTrans_impdtEntity With {.ImportDetailID = "OI2a", .OtherTransID = "OBP2"})
        Assert.Empty(OtherTrans_impdtBus.GetListArr())
        Assert.Empty(OtherTrans_imexpdtBus.GetListArr())
    End Sub
End Class
