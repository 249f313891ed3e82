''' <summary>
''' Checks fixed assets and the records around them: the assets, yearly balances, monthly
''' depreciation entries, cost adjustments with their reasons, and liquidations. The constructor
''' empties every such table and adds two assets whose monthly depreciation is cost divided by life.
''' The depreciation queries work from these rows, from liquidation dates and up to a given month.
''' The cost-adjustment queries sum increases and decreases up to a date. Each test builds its own
''' records on top of the two assets.
''' </summary>
Public Class FixedAssetTests
    Public Sub New()
        Database.Empty("FixedAsset", "FA_balance", "FA_depEntries", "FACostAdjustment", "FACostAdjustedReason",
                       "FAIncreasedReason", "FALiquidation")
        ' 2,000,000 a month from January 2024, and 1,000,000 a month from July 2024.
        FixedAssetBus.AddNew(New FixedAssetEntity With {.ID = "TS01", .Name = "Truck", .OrgCost = 120000000, .UsedDate = #1/15/2024#, .LifeMonths = 60})
        FixedAssetBus.AddNew(New FixedAssetEntity With {.ID = "TS02", .Name = "Computer", .OrgCost = 24000000, .UsedDate = #7/1/2024#, .LifeMonths = 24})
    End Sub

    ''' <summary>
    ''' Reads ID by late-bound name, so one helper serves every entity type these Bus calls return.
    ''' </summary>
    Private Shared Function IDs(ByVal list As ArrayList) As String()
        Return list.Cast(Of Object)().Select(Function(e) CStr(CallByName(e, "ID", CallType.Get))).ToArray()
    End Function

    <Fact>
    Public Sub AssetsAreStoredListedAndSearched()
        ' Update replaces TS02's stored fields with the name and the two accounts given here.
        FixedAssetBus.Update(New FixedAssetEntity With {.ID = "TS02", .Name = "Laptop", .OrgCost = 24000000, .UsedDate = #7/1/2024#, .LifeMonths = 24,
                                                        .DebitAccountID = "6274", .CreditAccountID = "2141"})
        FixedAssetBus.Save(New FixedAssetEntity With {.ID = "TS03", .Name = "Lathe", .OrgCost = 24000000, .UsedDate = #3/1/2024#, .LifeMonths = 48})
        Assert.Equal({"TS01", "TS02", "TS03"}, IDs(FixedAssetBus.GetListArr()))
        Dim ts02 As FixedAssetEntity = FixedAssetBus.GetItemByKey("TS02")
        Assert.Equal("Laptop 6274 2141", String.Join(" ", {ts02.Name, ts02.DebitAccountID, ts02.CreditAccountID}))
        Assert.Equal(#3/1/2024#, FixedAssetBus.GetItemByKey("TS03").UsedDate)
        ' The cost search is an exact match: TS02 and TS03 both cost 24,000,000, and TS01 does
        ' not.
        Assert.Equal({"TS02", "TS03"}, IDs(FixedAssetBus.SearchByOrgCost(24000000)))
        Assert.Equal({"TS01"}, IDs(FixedAssetBus.SearchByName("ruck")))
        Assert.Equal({"TS03"}, IDs(FixedAssetBus.SearchByID("03")))
        Dim table As DataTable = FixedAssetBus.GetTableFADepreciation()
        ' The first row is TS01: 120,000,000 / 60 = 2,000,000. TS02 would give 1,000,000 and TS03
        ' 500,000.
        Assert.Equal(2000000.0, CDbl(table.Rows(0)("MonthlyDepreciation")))
        FixedAssetBus.Delete(New FixedAssetEntity With {.ID = "TS03"})
        Assert.False(FixedAssetBus.isExist("TS03"))
        Assert.Null(FixedAssetBus.GetItemByKey("TS03"))
        Assert.Equal("FixedAsset", FixedAssetBus.GetListTable().TableName)
    End Sub

    <Fact>
    Public Sub DepreciationOfAMonthComesFromCostAndLife()
        ' TS01 goes into use in mid-January, yet January is charged in full (120,000,000 / 60 =
        ' 2,000,000), and nothing is charged before the month of use.
        Assert.Equal(2000000.0, FA_balanceBus.GetApportionValueByMonth_Year("TS01", 1, 2024))
        Assert.Equal(0.0, FA_balanceBus.GetApportionValueByMonth_Year("TS01", 12, 2023))
        Assert.Equal(0.0, FA_balanceBus.GetApportionValueByMonth_Year("TS02", 6, 2024))
        ' July 2024 is TS02's first month, so the total is 2,000,000 + 1,000,000 = 3,000,000.
        Assert.Equal(3000000.0, FA_balanceBus.GetTotalAppValueByMonth_Year(7, 2024))
        ' Twelve months of 2024 at 2,000,000 each are counted through the month given.
        Assert.Equal(24000000.0, FA_balanceBus.GetProgressiveAppValueByMonth_Year("TS01", 12, 2024))
        ' The life ends with December 2028: nothing after, and no more than the cost in all.
        Assert.Equal(2000000.0, FA_balanceBus.GetApportionValueByMonth_Year("TS01", 12, 2028))
        Assert.Equal(0.0, FA_balanceBus.GetApportionValueByMonth_Year("TS01", 1, 2029))
        ' Long after the life ends, the running sum stops at the cost: 60 × 2,000,000 =
        ' 120,000,000.
        Assert.Equal(120000000.0, FA_balanceBus.GetProgressiveAppValueByMonth_Year("TS01", 6, 2030))
        ' An unknown asset gives 0 rather than an error.
        Assert.Equal(0.0, FA_balanceBus.GetApportionValueByMonth_Year("NONE", 1, 2024))
    End Sub

    <Fact>
    Public Sub ALiquidatedAssetIsNotDepreciatedFromItsLiquidationMonth()
        ' A liquidation dated in March 2025 stops TS02's depreciation from March on; the day
        ' within the month does not matter.
        FALiquidationBus.AddNew(New FALiquidationEntity With {.ID = "TL01", .Number = "TL/01", .FAID = "TS02", .LiquidationDate = #3/10/2025#})
        Assert.Equal(1000000.0, FA_balanceBus.GetApportionValueByMonth_Year("TS02", 2, 2025))
        Assert.Equal(0.0, FA_balanceBus.GetApportionValueByMonth_Year("TS02", 3, 2025))
        ' July 2024 through February 2025 is 8 months at 1,000,000 = 8,000,000, and it stays
        ' unchanged through December.
        Assert.Equal(8000000.0, FA_balanceBus.GetProgressiveAppValueByMonth_Year("TS02", 12, 2025))
        ' Only TS01's 2,000,000 is left for March.
        Assert.Equal(2000000.0, FA_balanceBus.GetTotalAppValueByMonth_Year(3, 2025))
        Dim row As DataRow = FALiquidationBus.GetListFALiquidated().Rows(0)
        Assert.Equal(8000000.0, CDbl(row("DepValue")))
        ' Remaining value is cost less depreciation: 24,000,000 − 8,000,000.
        Assert.Equal(16000000.0, CDbl(row("RemainValue")))
    End Sub

    <Fact>
    Public Sub BalancesAreKeptByAssetAndYear()
        ' Balances are keyed by asset and year, so one asset holds one row per year.
        FA_balanceBus.AddNew(New FA_balanceEntity With {.FAID = "TS01", .Year = 2025, .OrgCost = 120000000, .DepValue = 22000000})
        FA_balanceBus.AddNew(New FA_balanceEntity With {.FAID = "TS01", .Year = 2026, .OrgCost = 120000000, .DepValue = 46000000})
        FA_balanceBus.Update(New FA_balanceEntity With {.FAID = "TS01", .Year = 2025, .OrgCost = 120000000, .DepValue = 24000000})
        FA_balanceBus.Save(New FA_balanceEntity With {.FAID = "TS02", .Year = 2025, .OrgCost = 24000000, .DepValue = 6000000})
        FA_balanceBus.Delete(New FA_balanceEntity With {.FAID = "TS01", .Year = 2026})
        ' The Update replaced 22,000,000 with 24,000,000 for 2025. Save inserted the TS02 row and
        ' the 2026 row was deleted, leaving two rows.
        Assert.Equal(24000000.0, FA_balanceBus.GetItemByKey("TS01", 2025).DepValue)
        Assert.Null(FA_balanceBus.GetItemByKey("TS01", 2026))
        Assert.Equal(2, FA_balanceBus.GetListArr().Count)
        Assert.True(FA_balanceBus.isExist("TS02", 2025))
        Assert.False(FA_balanceBus.isExist("TS02", 2026))
    End Sub

    <Fact>
    Public Sub DepreciationEntriesAreKeptByMonthAndYear()
        ' An empty table gives a highest ID of 0.
        Assert.Equal(0, FA_depEntriesBus.GetMaxID())
        ' Each array holds ID, month, asset and amount; all three entries are in 2025.
        For Each e As Object() In {New Object() {1, 1, "TS01", 2000000.0}, New Object() {2, 1, "TS02", 1000000.0}, New Object() {3, 2, "TS01", 2000000.0}}
            FA_depEntriesBus.AddNew(New FA_depEntriesEntity With {.ID = CStr(e(0)), .Month = CInt(e(1)), .Year = 2025, .Number = "KH" & CStr(e(0)),
                                    .FAID = CStr(e(2)), .DebitAccountID = "6274", .CreditAccountID = "2141", .CurrencyID = "VND",
                                    .Amount = CDbl(e(3)), .ConvertedAmount = CDbl(e(3))})
        Next
        Assert.Equal(3, FA_depEntriesBus.GetMaxID())
        ' The key is ID, month and year together.
        Assert.Equal("TS02", FA_depEntriesBus.GetItemByKey(2, 1, 2025).FAID)
        Assert.True(FA_depEntriesBus.isExist(3, 2, 2025))
        Dim january As DataTable = FA_depEntriesBus.ListByMonth_Year(1, 2025)
        ' January's entries come back with their asset names joined in, here in ID order.
        Assert.Equal({"Truck", "Computer"}, january.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("FAName"))).ToArray())
        ' Deleting a month removes entries 1 and 2 and leaves February's entry 3.
        FA_depEntriesBus.DeleteByMonth_Year(1, 2025)
        Assert.Equal({"3"}, IDs(FA_depEntriesBus.GetListArr()))
        ' Save on a stored key updates the amount in place.
        FA_depEntriesBus.Save(New FA_depEntriesEntity With {.ID = "3", .Month = 2, .Year = 2025, .FAID = "TS01", .Amount = 1500000})
        Assert.Equal(1500000.0, FA_depEntriesBus.GetItemByKey(3, 2, 2025).Amount)
        ' Delete names only the ID and still removes entry 3 without a month or year.
        FA_depEntriesBus.Delete(New FA_depEntriesEntity With {.ID = "3"})
        Assert.Empty(FA_depEntriesBus.GetListHash())
        ' Entry 1 of November and entry 11 of January join to the same text without a separator.
        FA_depEntriesBus.Save(New FA_depEntriesEntity With {.ID = "1", .Month = 11, .Year = 2025, .FAID = "TS01"})
        FA_depEntriesBus.Save(New FA_depEntriesEntity With {.ID = "11", .Month = 1, .Year = 2025, .FAID = "TS01"})
        ' Both rows are kept, and the three-part lookup below finds no entry with ID 1 in January.
        Assert.Equal(2, FA_depEntriesBus.GetListHash().Count)
        Assert.False(FA_depEntriesBus.isExist(1, 1, 2025))
    End Sub

    <Fact>
    Public Sub IncreasesAndDecreasesAreSummedUpToADate()
        ' TS01 gains 6,000,000 in March and 4,000,000 in September, and loses 1,000,000 at the end
        ' of June; TS02 gains 500,000.
        FACostAdjustmentBus.AddNew(New FACostAdjustmentEntity With {.ID = "DC01", .Number = "DC/01", .FAID = "TS01", .DateAdjustment = #3/1/2025#, .AmountIncreased = 6000000})
        FACostAdjustmentBus.AddNew(New FACostAdjustmentEntity With {.ID = "DC02", .Number = "DC/02", .FAID = "TS01", .DateAdjustment = #6/30/2025#, .AmountDecreased = 1000000})
        FACostAdjustmentBus.Save(New FACostAdjustmentEntity With {.ID = "DC03", .Number = "DC/03", .FAID = "TS01", .DateAdjustment = #9/1/2025#, .AmountIncreased = 4000000})
        FACostAdjustmentBus.Save(New FACostAdjustmentEntity With {.ID = "DC04", .Number = "DC/04", .FAID = "TS02", .DateAdjustment = #3/1/2025#, .AmountIncreased = 500000})
        ' Sums take only adjustments dated on or before the given date, and there are none by the
        ' end of February.
        Assert.Equal(0.0, FACostAdjustmentBus.GetAmountIncrease("TS01", #2/28/2025#))
        ' A time of day on the date does not pull in later adjustments, so only March's 6,000,000
        ' counts.
        Assert.Equal(6000000.0, FACostAdjustmentBus.GetAmountIncrease("TS01", #6/30/2025 3:00:00 PM#))
        ' The decrease dated on the very date given is included.
        Assert.Equal(1000000.0, FACostAdjustmentBus.GetAmountDecrease("TS01", #6/30/2025#))
        Assert.Equal(10000000.0, FACostAdjustmentBus.GetAmountIncrease("TS01", #12/31/2025#))
        Assert.Equal(0.0, FACostAdjustmentBus.GetAmountDecrease("TS02", #12/31/2025#))
        Dim adjusted As DataTable = FACostAdjustmentBus.GetListFACostAdjusted()
        ' Adjusted cost is cost plus increases less decreases: 120,000,000 + 10,000,000 −
        ' 1,000,000 for TS01, and 24,000,000 + 500,000 for TS02.
        Assert.Equal(129000000.0, CDbl(adjusted.Rows(0)("AdjustedCost")))
        Assert.Equal(24500000.0, CDbl(adjusted.Rows(1)("AdjustedCost")))
    End Sub

    <Fact>
    Public Sub CostAdjustmentsAreStoredAndTheirNumbersChecked()
        FACostAdjustmentBus.AddNew(New FACostAdjustmentEntity With {.ID = "DC01", .Number = "DC/01", .FAID = "TS01", .DateAdjustment = #3/1/2025#})
        FACostAdjustmentBus.AddNew(New FACostAdjustmentEntity With {.ID = "DC02", .Number = "DC/02", .FAID = "TS02", .DateAdjustment = #3/1/2025#})
        FACostAdjustmentBus.Update(New FACostAdjustmentEntity With {.ID = "DC02", .Number = "DC/09", .FAID = "TS02", .DateAdjustment = #3/1/2025#})
        ' isExistNumber checks the document number, not the ID, so after the Update only the new
        ' number exists.
        Assert.True(FACostAdjustmentBus.isExistNumber("DC/09"))
        Assert.False(FACostAdjustmentBus.isExistNumber("DC/02"))
        Assert.Equal("TS02", FACostAdjustmentBus.GetItemByKey("DC02").FAID)
        ' The ID search matches part of the ID.
        Assert.Equal({"DC02"}, IDs(FACostAdjustmentBus.SearchByID("02")))
        FACostAdjustmentBus.Delete(New FACostAdjustmentEntity With {.ID = "DC01"})
        Assert.Equal({"DC02"}, IDs(FACostAdjustmentBus.GetListArr()))
        Assert.False(FACostAdjustmentBus.isExist("DC01"))
    End Sub

    <Fact>
    Public Sub ReasonsAreStoredAndSearched()
        ' Cost-adjustment reasons take integer IDs, while increase reasons below take text IDs.
        FACostAdjustedReasonBus.AddNew(New FACostAdjustedReasonEntity With {.ID = 1, .Name = "Upgrade"})
        FACostAdjustedReasonBus.AddNew(New FACostAdjustedReasonEntity With {.ID = 2, .Name = "Partial removal"})
        FACostAdjustedReasonBus.Update(New FACostAdjustedReasonEntity With {.ID = 2, .Name = "Part removed"})
        FACostAdjustedReasonBus.Save(New FACostAdjustedReasonEntity With {.ID = 3, .Name = "Revaluation"})
        FACostAdjustedReasonBus.Delete(New FACostAdjustedReasonEntity With {.ID = 1})
        Assert.Equal("Part removed", FACostAdjustedReasonBus.GetItemByKey(2).Name)
        Assert.True(FACostAdjustedReasonBus.isExist(3))
        Assert.False(FACostAdjustedReasonBus.isExist(1))
        Assert.Equal({"3"}, IDs(FACostAdjustedReasonBus.SearchByName("Reval")))
        ' Searching by the integer 2 returns a list holding only reason 2.
        Assert.Equal({"2"}, IDs(FACostAdjustedReasonBus.SearchByID(2)))

        FAIncreasedReasonBus.AddNew(New FAIncreasedReasonEntity With {.ID = "BUY", .Name = "Bought"})
        FAIncreasedReasonBus.Save(New FAIncreasedReasonEntity With {.ID = "GIFT", .Name = "Given"})
        FAIncreasedReasonBus.Update(New FAIncreasedReasonEntity With {.ID = "BUY", .Name = "Bought new"})
        FAIncreasedReasonBus.Delete(New FAIncreasedReasonEntity With {.ID = "GIFT"})
        Assert.Equal("Bought new", FAIncreasedReasonBus.GetItemByKey("BUY").Name)
        Assert.Equal({"BUY"}, IDs(FAIncreasedReasonBus.SearchByName("new")))
        ' GIFT was deleted, so no stored ID contains GI.
        Assert.Empty(FAIncreasedReasonBus.SearchByID("GI"))
        Assert.Equal(1, FAIncreasedReasonBus.GetListTable().Rows.Count)
    End Sub

    <Fact>
    Public Sub LiquidationsAreFoundByAssetAndNumber()
        FALiquidationBus.AddNew(New FALiquidationEntity With {.ID = "TL01", .Number = "TL/01", .FAID = "TS01", .LiquidationDate = #1/10/2026#})
        FALiquidationBus.AddNew(New FALiquidationEntity With {.ID = "TL02", .Number = "TL/02", .FAID = "TS02", .LiquidationDate = #2/10/2026#})
        FALiquidationBus.Update(New FALiquidationEntity With {.ID = "TL02", .Number = "TL/05", .FAID = "TS02", .LiquidationDate = #2/10/2026#})
        ' A liquidation is found by the asset it ends as well as by its own ID.
        Assert.Equal("TL02", FALiquidationBus.GetItemByFAID("TS02").ID)
        Assert.True(FALiquidationBus.isExistNumber("TL/05"))
        Assert.False(FALiquidationBus.isExistNumber("TL/02"))
        Assert.Equal({"TL01"}, IDs(FALiquidationBus.SearchByID("01")))
        FALiquidationBus.Delete(New FALiquidationEntity With {.ID = "TL01"})
        ' After TL01 is deleted, no liquidation refers to TS01 any longer.
        Assert.False(FALiquidationBus.isExistFAID("TS01"))
        Assert.Null(FALiquidationBus.GetItemByFAID("TS01"))
        Assert.Equal({"TL02"}, IDs(FALiquidationBus.GetListArr()))
    End Sub

    <Fact>
    Public Sub AnAssetIsNotLiquidatedTwice()
        FALiquidationBus.AddNew(New FALiquidationEntity With {.ID = "TL01", .Number = "TL/01", .FAID = "TS01", .LiquidationDate = #1/10/2026#})
        Assert.True(FALiquidationBus.isExistFAID("TS01"))
        ' The database refuses a second liquidation of the same asset with an exception, whether
        ' it is added or saved under a new ID.
        Assert.Throws(Of MySqlConnector.MySqlException)(Sub() FALiquidationBus.AddNew(New FALiquidationEntity With {.ID = "TL02", .Number = "TL/02", .FAID = "TS01", .LiquidationDate = #2/10/2026#}))
        Assert.Throws(Of MySqlConnector.MySqlException)(Sub() FALiquidationBus.Save(New FALiquidationEntity With {.ID = "TL03", .Number = "TL/03", .FAID = "TS01", .LiquidationDate = #2/10/2026#}))
        ' Saving the stored TL01 updates it in place, leaving a single row under the new number.
        FALiquidationBus.Save(New FALiquidationEntity With {.ID = "TL01", .Number = "TL/09", .FAID = "TS01", .LiquidationDate = #1/10/2026#})
        Assert.Equal({"TL/09"}, FALiquidationBus.GetListTable().Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Number"))).ToArray())
    End Sub
End Class
