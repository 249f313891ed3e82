''' <summary>
''' Checks the object lists: first-level objects with their groups and customer or vendor types,
''' second-level objects, and the links that tie them to accounts. The constructor empties every
''' table involved. It then adds two groups, one customer type, one vendor type, three first-level
''' objects (a customer, a vendor hidden from 2025, and one of neither type) and two second-level
''' objects. Each test changes or queries that set and compares the IDs it gets back, in the order
''' returned.
''' </summary>
Public Class Detail1Tests
    Public Sub New()
        Database.Empty("tbl_Detail1", "Detail2", "ObjectGroup", "CustomerType", "VendorType", "AccDt1", "AccDt1Dt2")
        ObjectGroupBus.AddNew(New ObjectGroupEntity With {.ID = 1, .Name = "Partners"})
        ObjectGroupBus.AddNew(New ObjectGroupEntity With {.ID = 2, .Name = "Staff"})
        CustomerTypeBus.AddNew(New CustomerTypeEntity With {.ID = "RET", .Name = "Retail"})
        VendorTypeBus.AddNew(New VendorTypeEntity With {.ID = "SUP", .Name = "Supplier"})
        Detail1Bus.AddNew(New Detail1Entity With {.ID = "C01", .Name = "Alpha Trading", .Address = "12 Hang Bac", .Tel = "0901",
                                                  .TaxCode = "0101", .ObjectGroupID = 1, .CustomerTypeID = "RET"})
        Detail1Bus.AddNew(New Detail1Entity With {.ID = "V01", .Name = "Beta Supplies", .Address = "7 Le Loi", .Tel = "0902",
                                                  .TaxCode = "0202", .ObjectGroupID = 1, .VendorTypeID = "SUP", .HideYear = 2025})
        Detail1Bus.AddNew(New Detail1Entity With {.ID = "E01", .Name = "Chi Nguyen", .ObjectGroupID = 2})
        Detail2Bus.AddNew(New Detail2Entity With {.ID = "P1", .Name = "Project one"})
        Detail2Bus.AddNew(New Detail2Entity With {.ID = "P2", .Name = "Project two"})
    End Sub

    ''' <summary>
    ''' Lists come back either as DataRow collections or as entity lists. A row gives its ID column
    ''' and any other item its ID property, read by late binding, so both shapes reduce to the same
    ''' ID array.
    ''' </summary>
    Private Shared Function IDs(ByVal list As IEnumerable) As String()
        Dim result As New List(Of String)
        For Each item As Object In list
            result.Add(If(TypeOf item Is DataRow, item("ID"), item.ID).ToString())
        Next
        Return result.ToArray()
    End Function

    <Fact>
    Public Sub Detail1ListsAndCustomerOrVendorLookups()
        Assert.Equal({"C01", "E01", "V01"}, IDs(Detail1Bus.GetListArr()))
        Assert.Equal("tbl_Detail1", Detail1Bus.GetListTable().TableName)
        Assert.Equal("Beta Supplies", CType(Detail1Bus.GetListHash()("V01"), Detail1Entity).Name)
        ' Only C01 and V01 carry a customer or vendor type, so E01 is left out of these lists and
        ' of the key lookup below.
        Assert.Equal({"C01", "V01"}, IDs(Detail1Bus.ListInCustomerOrVendor()))
        Assert.Equal({"C01", "V01"}, IDs(Detail1Bus.ListTableInCustomerOrVendor().Rows))
        Assert.Equal("Chi Nguyen", Detail1Bus.GetItemByID("E01").Name)
        Assert.Null(Detail1Bus.GetItemByKeyInCustomerOrVendor("E01"))
        Assert.Equal("SUP", Detail1Bus.GetItemByKeyInCustomerOrVendor("V01").VendorTypeID)
        Assert.True(Detail1Bus.isExist("E01"))
        Assert.False(Detail1Bus.isExist("X99"))
    End Sub

    <Fact>
    Public Sub Detail1UpdateSaveAndDelete()
        Detail1Bus.Update(New Detail1Entity With {.ID = "E01", .Name = "Chi Tran", .ObjectGroupID = 2})
        Detail1Bus.Save(New Detail1Entity With {.ID = "C02", .Name = "Gamma Ltd", .ObjectGroupID = 1, .CustomerTypeID = "RET"})
        ' Saving the existing C01 without a customer type clears it, so afterwards only the new
        ' C02 counts as customer or vendor.
        Detail1Bus.Save(New Detail1Entity With {.ID = "C01", .Name = "Alpha Group", .ObjectGroupID = 1})
        Detail1Bus.Delete(New Detail1Entity With {.ID = "V01"})
        Assert.Equal("Chi Tran", Detail1Bus.GetItemByID("E01").Name)
        Assert.Equal("Alpha Group", Detail1Bus.GetItemByID("C01").Name)
        Assert.Equal({"C01", "C02", "E01"}, IDs(Detail1Bus.GetListArr()))
        Assert.Equal({"C02"}, IDs(Detail1Bus.ListInCustomerOrVendor()))
    End Sub

    <Fact>
    Public Sub Detail1FiltersByGroupTaxCodeAndHiddenYear()
        Assert.Equal({"E01"}, IDs(Detail1Bus.GetListByObjectGroupID(2)))
        Assert.Equal({"C01", "V01"}, IDs(Detail1Bus.ListDataFilter(1)))
        ' The tax-code search matches part of the code: 02 is inside V01's 0202 but not C01's
        ' 0101.
        Assert.Equal({"V01"}, IDs(Detail1Bus.SearchByTaxCode("02")))
        Assert.Equal({"C01", "E01", "V01"}, IDs(Detail1Bus.ListDataNotHide(2024)))
        ' V01's hide year is 2025, so it is still listed for 2024 and gone for 2025. Objects with
        ' no hide year stay in both lists.
        Assert.Equal({"C01", "E01"}, IDs(Detail1Bus.ListDataNotHide(2025)))
    End Sub

    <Fact>
    Public Sub Detail1SearchesMatchPartOfAField()
        ' Every search here matches part of the field; C0 finds only C01 because no C02 exists in
        ' this test.
        Assert.Equal({"C01"}, IDs(Detail1Bus.SearchByID("C0")))
        Assert.Equal({"V01"}, IDs(Detail1Bus.SearchTableByID("V").Rows))
        Assert.Equal({"C01"}, IDs(Detail1Bus.SearchByName("Trad")))
        Assert.Equal({"E01"}, IDs(Detail1Bus.SearchTableByName("Nguyen").Rows))
        Assert.Equal({"V01"}, IDs(Detail1Bus.SearchByAddress("Le Loi")))
        Assert.Equal({"C01"}, IDs(Detail1Bus.SearchByTel("901")))
        Assert.Empty(Detail1Bus.SearchByName("Omega"))
    End Sub

    <Fact>
    Public Sub Detail1ListsByTheObjectsAnAccountKeeps()
        ' C01 is tied to account 131 and V01 to 331. For 131 the NotIn lists therefore hold E01
        ' and V01, and the AccID lists hold only C01.
        AccDt1Bus.AddNew(New AccDt1Entity With {.AccountID = "131", .Detail1ID = "C01"})
        AccDt1Bus.AddNew(New AccDt1Entity With {.AccountID = "331", .Detail1ID = "V01"})
        Assert.Equal({"E01", "V01"}, IDs(Detail1Bus.ListDataNotInAccID("131")))
        Assert.Equal({"E01", "V01"}, IDs(Detail1Bus.SearchByID_NotInAccID("01", "131")))
        ' The name searched for is C01's, and 131 keeps C01, so nothing outside the account
        ' matches.
        Assert.Empty(Detail1Bus.SearchByName_NotInAccID("Alpha", "131"))
        Assert.Equal({"C01"}, IDs(Detail1Bus.SearchByID_AccID("0", "131")))
        Assert.Equal({"C01"}, IDs(Detail1Bus.SearchByName_AccID("Alpha", "131")))
        ' The name is V01's, and V01 is kept by 331, not by 131.
        Assert.Empty(Detail1Bus.SearchTableByName_AccID("Beta", "131").Rows)
    End Sub

    <Fact>
    Public Sub Detail2Jobs()
        Detail2Bus.Update(New Detail2Entity With {.ID = "P2", .Name = "Project two, phase 2"})
        Detail2Bus.Save(New Detail2Entity With {.ID = "P3", .Name = "Warehouse"})
        Assert.Equal({"P1", "P2", "P3"}, IDs(Detail2Bus.GetListArr()))
        Assert.Equal("Project two, phase 2", Detail2Bus.GetItemByID("P2").Name)
        ' 3 occurs only in P3, and the name search matches P1 and P2 but not the new P3.
        Assert.Equal({"P3"}, IDs(Detail2Bus.SearchByID("3")))
        Assert.Equal({"P1", "P2"}, IDs(Detail2Bus.SearchTableByName("Project").Rows))
        Detail2Bus.Delete(New Detail2Entity With {.ID = "P1"})
        Assert.False(Detail2Bus.isExist("P1"))
        Assert.Null(Detail2Bus.GetItemByID("P1"))
        ' P1 was deleted, so two of the three rows are left.
        Assert.Equal(2, Detail2Bus.GetListTable().Rows.Count)
    End Sub

    <Fact>
    Public Sub Detail2ListsByTheObjectsAnAccountAndDetail1Keep()
        ' P1 is tied to 131 with C01, and P2 to 131 with V01. For the pair 131 and C01, P2
        ' therefore counts as outside and P1 as inside.
        AccDt1Dt2Bus.AddNew(New AccDt1Dt2Entity With {.AccountID = "131", .Detail1ID = "C01", .Detail2ID = "P1"})
        AccDt1Dt2Bus.AddNew(New AccDt1Dt2Entity With {.AccountID = "131", .Detail1ID = "V01", .Detail2ID = "P2"})
        Assert.Equal({"P2"}, IDs(Detail2Bus.ListDataNotInAccDt1("131", "C01")))
        Assert.Equal({"P2"}, IDs(Detail2Bus.SearchByName_NotInAccDt1("Project", "131", "C01")))
        ' 1 matches only P1, which the pair keeps, so nothing is returned.
        Assert.Empty(Detail2Bus.SearchByID_NotInAccDt1("1", "131", "C01"))
        Assert.Equal({"P1"}, IDs(Detail2Bus.SearchByName_AccDt1("Project", "131", "C01")))
        Assert.Equal({"P1"}, IDs(Detail2Bus.SearchByID_AccDt1("P", "131", "C01")))
    End Sub

    <Fact>
    Public Sub ObjectGroupJobs()
        ' With no ID given, the new group gets 3, the next after the two made in the constructor.
        ObjectGroupBus.AddNew(New ObjectGroupEntity With {.Name = "Banks"})
        ObjectGroupBus.Update(New ObjectGroupEntity With {.ID = 2, .Name = "Employees"})
        ObjectGroupBus.Save(New ObjectGroupEntity With {.ID = 1, .Name = "Customers and vendors"})
        Assert.Equal({"1", "2", "3"}, IDs(ObjectGroupBus.GetListArr()))
        Assert.Equal("Banks", ObjectGroupBus.GetItemByID("3").Name)
        ' The group hash is keyed by the integer ID.
        Assert.Equal("Employees", CType(ObjectGroupBus.GetListHash()(2), ObjectGroupEntity).Name)
        ObjectGroupBus.Delete(New ObjectGroupEntity With {.ID = 1})
        Assert.Null(ObjectGroupBus.GetItemByID("1"))
        Assert.Equal("ObjectGroupTable", ObjectGroupBus.GetListTable().TableName)
    End Sub

    <Fact>
    Public Sub CustomerAndVendorTypeJobs()
        CurrencyBus.Save(New CurrencyEntity With {.ID = "USD", .Name = "US dollar"})
        CustomerTypeBus.AddNew(New CustomerTypeEntity With {.ID = "WHO", .Name = "Wholesale"})
        CustomerTypeBus.Update(New CustomerTypeEntity With {.ID = "RET", .Name = "Retail shops"})
        CustomerTypeBus.Save(New CustomerTypeEntity With {.ID = "WHO", .Name = "Wholesalers"})
        VendorTypeBus.Save(New VendorTypeEntity With {.ID = "SRV", .Name = "Services"})
        VendorTypeBus.Update(New VendorTypeEntity With {.ID = "SUP", .Name = "Goods"})
        Assert.Equal({"RET", "WHO"}, IDs(CustomerTypeBus.GetListArr()))
        Assert.Equal("Wholesalers", CustomerTypeBus.GetItemByKey("WHO").Name)
        ' isExist finds type IDs in any case, both before and after deletes.
        Assert.True(CustomerTypeBus.isExist("ret"))
        Assert.Equal({"SRV", "SUP"}, IDs(VendorTypeBus.GetListArr()))
        Assert.Equal("Goods", VendorTypeBus.GetItemByKey("SUP").Name)
        CustomerTypeBus.Delete(New CustomerTypeEntity With {.ID = "RET"})
        VendorTypeBus.Delete(New VendorTypeEntity With {.ID = "SRV"})
        Assert.False(CustomerTypeBus.isExist("RET"))
        Assert.False(VendorTypeBus.isExist("srv"))
        Assert.True(VendorTypeBus.isExist("sup"))
        Assert.Equal("VendorType", VendorTypeBus.GetListTable().TableName)
    End Sub
End Class
