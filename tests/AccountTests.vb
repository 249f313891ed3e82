''' <summary>
''' Checks AccountBus against a chart of five accounts set up in the constructor: 111 with children
''' 1111 and 1112, and 131 and 007 without parents. AccDt1 is emptied too, since two tests read
''' which accounts keep a Detail1 object. The IDs helper turns each returned ArrayList into an array
''' of IDs in returned order, so the assertions fix ordering as well as content. The tests cover
''' reading back, parent and child lookups, the three list shapes, update, save and delete,
''' searches, lists by kind and by code string, and prefix-based parent checks.
''' </summary>
Public Class AccountTests
    Public Sub New()
        Database.Empty("Account", "AccDt1")
        AccountBus.AddNew(New AccountEntity With {.ID = "111", .Name = "Cash"})
        AccountBus.AddNew(New AccountEntity With {.ID = "1111", .Name = "Cash in dong", .ParentID = "111"})
        AccountBus.AddNew(New AccountEntity With {.ID = "1112", .Name = "Cash in foreign currency", .ParentID = "111"})
        AccountBus.AddNew(New AccountEntity With {.ID = "131", .Name = "Receivable"})
        ' The off-balance test expects this account as the only one of its kind.
        AccountBus.AddNew(New AccountEntity With {.ID = "007", .Name = "Foreign currency held"})
    End Sub

    Private Shared Function IDs(ByVal list As ArrayList) As String()
        ' Cast raises InvalidCastException if any item is not an AccountEntity.
        Return list.Cast(Of AccountEntity)().Select(Function(a) a.ID).ToArray()
    End Function

    <Fact>
    Public Sub ParentAndChildrenAreReadBack()
        Dim child As AccountEntity = AccountBus.GetItemByID("1112")
        Assert.Equal("Cash in foreign currency", child.Name)
        Assert.Equal("111", child.ParentID)
        Assert.Equal({"1111", "1112"}, IDs(AccountBus.GetListByParentID("111")))
        Assert.True(AccountBus.isHasChild("111"))
        ' 1111 names no child, so isHasChild is false for a leaf account.
        Assert.False(AccountBus.isHasChild("1111"))
    End Sub

    <Fact>
    Public Sub ListsComeInThreeShapes()
        ' The order is by ID as text: 007 before 111, and 1111 and 1112 before 131, since 111
        ' sorts before 131.
        Assert.Equal({"007", "111", "1111", "1112", "131"}, IDs(AccountBus.GetListArr()))
        Assert.Equal("Account", AccountBus.GetListTable().TableName)
        Assert.Equal(5, AccountBus.GetListTable().Rows.Count)
        ' The hash is keyed by the account ID alone.
        Assert.Equal("Receivable", CType(AccountBus.GetListHash()("131"), AccountEntity).Name)
        Assert.True(AccountBus.isExist("1111"))
    End Sub

    <Fact>
    Public Sub UpdateSaveAndDeleteChangeTheStoredRows()
        AccountBus.Update(New AccountEntity With {.ID = "131", .Name = "Customers"})
        AccountBus.Save(New AccountEntity With {.ID = "1113", .Name = "Gold", .ParentID = "111"})
        ' Save of an existing ID overwrites it, so 1111 is renamed Dong and not added again.
        AccountBus.Save(New AccountEntity With {.ID = "1111", .Name = "Dong", .ParentID = "111"})
        ' Only the ID is set, so Delete needs nothing but the key.
        AccountBus.Delete(New AccountEntity With {.ID = "007"})
        Assert.Equal("Customers", AccountBus.GetItemByID("131").Name)
        Assert.Equal("Dong", AccountBus.GetItemByID("1111").Name)
        Assert.Equal({"1111", "1112", "1113"}, IDs(AccountBus.GetListByParentID("111")))
        Assert.False(AccountBus.isExist("007"))
    End Sub

    <Fact>
    Public Sub SearchesMatchPartOfTheIDTheNameOrThePrefix()
        ' SearchByID matches anywhere in the ID: 12 occurs only in 1112.
        Assert.Equal({"1112"}, IDs(AccountBus.SearchByID("12")))
        ' SearchByPrefix matches only at the start, and no ID begins with 12.
        Assert.Empty(AccountBus.SearchByPrefix("12"))
        Assert.Equal({"111", "1111", "1112"}, IDs(AccountBus.SearchByPrefix("11")))
        Assert.Equal({"007", "1112"}, IDs(AccountBus.SearchByName("currency")))
    End Sub

    <Fact>
    Public Sub ListsByKindAndByCodeString()
        ' The expected list holds every account that no other account names as parent; 111 is left
        ' out because 1111 and 1112 name it.
        Assert.Equal({"007", "1111", "1112", "131"}, IDs(AccountBus.ListDataIsChild()))
        Assert.Equal({"007"}, IDs(AccountBus.ListDataByOffBalanceItem()))
        ' The result also holds 1111 and 1112, which begin with 111, so matching is wider than
        ' exact IDs; the space after the comma does not stop 131 from matching.
        Assert.Equal({"111", "1111", "1112", "131"}, IDs(AccountBus.ListDataByAccCodeString("111, 131")))
        ' Only 1112 matches: no account is 1310 or begins with it.
        Assert.Equal({"1112"}, IDs(AccountBus.ListDataByAccCodeString_Left4Char("1112,1310")))
    End Sub

    <Fact>
    Public Sub ListsByDetail1ReadWhichAccountsKeepTheObject()
        Database.Execute("INSERT INTO AccDt1 (AccountID, Detail1ID) VALUES ('131', 'C01'), ('1111', 'C02')")
        ' NotIn leaves out only 131; 1111 stays because its link is to C02, not C01.
        Assert.Equal({"131"}, IDs(AccountBus.ListDataInDetail1ID("C01")))
        Assert.Equal({"007", "111", "1111", "1112"}, IDs(AccountBus.ListDataNotInDetail1ID("C01")))
    End Sub

    <Fact>
    Public Sub IsParentChildFollowsTheCodePrefix()
        ' The expectations fit a strict code prefix: 1112 begins with 111, an account is not its
        ' own child, 1111 does not begin with 112, and a longer code is never the parent of a
        ' shorter one.
        Assert.True(AccountBus.isParentChild("111", "1112"))
        Assert.False(AccountBus.isParentChild("111", "111"))
        Assert.False(AccountBus.isParentChild("112", "1111"))
        Assert.False(AccountBus.isParentChild("1111", "111"))
    End Sub

    <Fact>
    Public Sub ALookupThatFindsNothing()
        Assert.Null(AccountBus.GetItemByID("999"))
        Assert.Empty(AccountBus.GetListByParentID("999"))
        Assert.False(AccountBus.isExist("999"))
    End Sub
End Class
