''' <summary>
''' Tests the product, store, store-group, opening-stock and work-in-progress data classes against a
''' seeded catalogue. P1 and P2 are type 1 in category C1, with OutsideTrack set only on P2, and P3
''' is type 2 in C2; S1 and S2 are stores. The constructor empties the six tables and reseeds the
''' products and stores before each test, so each test adds only its own groups, stock or work in
''' progress. The two IDs overloads turn an entity list or a data table into an ID array, so results
''' can be compared in order.
''' </summary>
Public Class ProductTests
    Public Sub New()
        Database.Empty("Product", "Store", "SummaryStore", "SummaryStore_Store", "Inventories", "Wip")
        ProductBus.AddNew(New ProductEntity With {.ID = "P1", .Name = "Steel bar", .CategoryID = "C1", .Type = 1})
        ProductBus.AddNew(New ProductEntity With {.ID = "P2", .Name = "Steel sheet", .CategoryID = "C1", .Type = 1, .OutsideTrack = True})
        ProductBus.AddNew(New ProductEntity With {.ID = "P3", .Name = "Paint", .CategoryID = "C2", .Type = 2})
        StoreBus.AddNew(New StoreEntity With {.ID = "S1", .Name = "Main store"})
        StoreBus.AddNew(New StoreEntity With {.ID = "S2", .Name = "Yard"})
    End Sub

    Private Shared Function IDs(ByVal list As ArrayList) As String()
        Return list.Cast(Of ProductEntity)().Select(Function(p) p.ID).ToArray()
    End Function

    Private Shared Function IDs(ByVal table As DataTable) As String()
        Return table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("ID"))).ToArray()
    End Function

    <Fact>
    Public Sub ProductsAreWrittenAndReadBack()
        ' Update rewrites P3, Save adds P4 under a new key, and Delete removes P1 given only its
        ' key.
        ProductBus.Update(New ProductEntity With {.ID = "P3", .Name = "Primer", .CategoryID = "C2", .Type = 2})
        ProductBus.Save(New ProductEntity With {.ID = "P4", .Name = "Bolt", .Type = 1})
        ProductBus.Delete(New ProductEntity With {.ID = "P1"})
        Assert.Equal("Primer", ProductBus.GetItemByKey("P3").Name)
        Assert.Equal({"P2", "P3", "P4"}, IDs(ProductBus.GetListArr()))
        Assert.True(ProductBus.isExist("P4"))
        Assert.False(ProductBus.isExist("P1"))
        ' A missing key returns Nothing rather than throwing.
        Assert.Null(ProductBus.GetItemByKey("P1"))
    End Sub

    <Fact>
    Public Sub ListsAndSearchesFilterByCategoryTypeAndOutsideTrack()
        Assert.Equal({"P1", "P2"}, IDs(ProductBus.ListDataByCategoryID("C1")))
        ' OutsideTrack acts as a filter: type 1 with the flag off leaves only P1, since P2 has it
        ' set.
        Assert.Equal({"P1"}, IDs(ProductBus.ListByType_OutsideTrack(1, False)))
        ' The exclude form keeps the other types, so with the flag off only P3 remains.
        Assert.Equal({"P3"}, IDs(ProductBus.ListTableByExcludeType_OutsideTrack(1, False)))
        Assert.Equal({"P2"}, IDs(ProductBus.ListTableByOutsideTrack(True)))
        ' "P" is part of every ID, so it matches all three, and the flag off then drops P2.
        Assert.Equal({"P1", "P3"}, IDs(ProductBus.SearchByID_OutsideTrack("P", False)))
        Assert.Equal({"P2"}, IDs(ProductBus.SearchByName_Type_OutsideTrack("Steel", 1, True)))
        ' P2 is type 1, so asking for type 2 finds nothing even though the name matches.
        Assert.Empty(ProductBus.SearchByName_Type_OutsideTrack("Steel", 2, True))
        Assert.True(ProductBus.IsProductOutsideTrack("P2"))
        Assert.False(ProductBus.IsProductOutsideTrack("P1"))
    End Sub

    <Fact>
    Public Sub StoreGroupsHoldTheirStores()
        SummaryStoreBus.AddNew(New SummaryStoreEntity With {.ID = "G1", .Name = "All stores"})
        SummaryStore_StoreBus.AddNew(New SummaryStore_StoreEntity With {.SummaryStoreID = "G1", .StoreID = "S1"})
        SummaryStore_StoreBus.AddNew(New SummaryStore_StoreEntity With {.SummaryStoreID = "G1", .StoreID = "S2"})
        Assert.Equal(2, SummaryStore_StoreBus.ListBySummaryStoreID("G1").Count)
        ' A link's key is the group ID and the store ID joined as text.
        Assert.True(SummaryStore_StoreBus.isExist("G1S2"))
        ' "G1S" with "2" joins to the same text as "G1" with "S2".
        SummaryStore_StoreBus.AddNew(New SummaryStore_StoreEntity With {.SummaryStoreID = "G1S", .StoreID = "2"})
        Assert.True(SummaryStore_StoreBus.isExist("G1S2"))
        SummaryStore_StoreBus.Delete(New SummaryStore_StoreEntity With {.SummaryStoreID = "G1S", .StoreID = "2"})
        SummaryStore_StoreBus.Delete(New SummaryStore_StoreEntity With {.SummaryStoreID = "G1", .StoreID = "S2"})
        ' Both links that spelled "G1S2" are gone, so S2 belongs to no group.
        Assert.Empty(SummaryStore_StoreBus.ListByStoreID("S2"))
        ' The store search matches part of a name: "ar" finds Yard.
        Assert.Equal("Yard", CType(StoreBus.SearchByName("ar")(0), StoreEntity).Name)
        SummaryStoreBus.Delete(New SummaryStoreEntity With {.ID = "G1"})
        Assert.False(SummaryStoreBus.isExist("G1"))
        ' Deleting group G1 also removes its remaining link to S1.
        Assert.Empty(SummaryStore_StoreBus.GetListArr())
    End Sub

    <Fact>
    Public Sub OpeningStockIsKeptByStoreProductAndYear()
        InventoriesBus.AddNew(New InventoriesEntity With {.StoreID = "S1", .ProductID = "P1", .Year = 2024, .Quantity = 10, .Amount = 1000})
        InventoriesBus.AddNew(New InventoriesEntity With {.StoreID = "S1", .ProductID = "P3", .Year = 2024, .Quantity = 5, .Amount = 250})
        InventoriesBus.AddNew(New InventoriesEntity With {.StoreID = "S1", .ProductID = "P1", .Year = 2025, .Quantity = 8, .Amount = 800})
        InventoriesBus.Update(New InventoriesEntity With {.StoreID = "S1", .ProductID = "P3", .Year = 2024, .Quantity = 6, .Amount = 300})
        ' Only S1's 2024 rows are listed, with product names; P1's 2025 row stays out.
        Dim list As DataTable = InventoriesBus.ListByStoreID("S1", 2024)
        Assert.Equal({"Steel bar", "Paint"}, list.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("ProductName"))).ToArray())
        Assert.Equal(6.0, InventoriesBus.GetItemByKey("S1", "P3", 2024).Quantity)
        Assert.Equal(1, InventoriesBus.SearchByProductName("S1", 2025, "bar").Rows.Count)
        ' The hash is keyed by store, product and year joined as text, here "S1" & "P1" & "2025".
        Assert.True(InventoriesBus.GetListHash().ContainsKey("S1P12025"))
        ' Returns Nothing when no row exists for that store, product and year.
        Assert.Null(InventoriesBus.GetItemByKey("S2", "P1", 2024))
    End Sub

    <Fact>
    Public Sub WorkInProgressIsListedByMonthAndYear()
        WipBus.AddNew(New WipEntity With {.StoreID = "S1", .ProductID = "P1", .Year = 2024, .Month = 3, .Amount = 500})
        WipBus.AddNew(New WipEntity With {.StoreID = "S1", .ProductID = "P3", .Year = 2024, .Month = 4, .Amount = 200})
        ' Both P3 rows fall in 2024. GetItemByKey, isExist and Delete take store, product and
        ' year, but no month.
        WipBus.Save(New WipEntity With {.StoreID = "S1", .ProductID = "P3", .Year = 2024, .Month = 3, .Amount = 250})
        ' Month 3 holds P1's row and P3's saved row.
        Assert.Equal(2, WipBus.ListByMonth_Year(3, 2024).Rows.Count)
        Assert.Equal(250.0, WipBus.GetItemByKey("S1", "P3", 2024).Amount)
        WipBus.Delete(New WipEntity With {.StoreID = "S1", .ProductID = "P1", .Year = 2024})
        ' Deleting by store, product and year removes P1 while P3 stays.
        Assert.False(WipBus.isExist("S1", "P1", 2024))
        Assert.True(WipBus.isExist("S1", "P3", 2024))
    End Sub
End Class
