''' <summary>
''' Checks MenuBus's menu tree, where each item holds a parent ID, a display order and an optional
''' form command, together with AuthoritiesBus's per-user rights on items. The setup builds two top
''' items under root "0" and three children of 01 ordered 1 to 3, and each test then writes through
''' MenuBus and reads the tree back. The tests cover listing, new IDs and orders under a parent,
''' shifting display order, limiting children to a user's rights, and moving an item with its
''' subtree and rights by drag and drop.
''' </summary>
Public Class MenuTests
    Public Sub New()
        ' Both tables are emptied, so each test starts from the same five items and no rights.
        Database.Empty("Menu", "Authorities")
        AddItem("01", "0", "System", Nothing, 1)
        AddItem("02", "0", "Catalogs", Nothing, 2)
        AddItem("011", "01", "Users", "frmUser", 1)
        AddItem("012", "01", "Menu", "frmMenu", 2)
        AddItem("013", "01", "Settings", "frmConfig", 3)
    End Sub

    Private Shared Sub AddItem(ByVal id As String, ByVal parent As String, ByVal name As String, ByVal command As String, ByVal order As Integer)
        MenuBus.AddNew(New MenuEntity With {.itemID = id, .parentID = parent, .itemName = name, .command = command, .orderDisplay = order})
    End Sub

    ' The children of a parent in display order.
    Private Shared Function Children(ByVal parentID As String) As String()
        Return MenuBus.getListMenuByParentID_(parentID).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("itemID"))).ToArray()
    End Function

    <Fact>
    Public Sub ItemsAreWrittenAndListed()
        MenuBus.Update(New MenuEntity With {.itemID = "012", .parentID = "01", .itemName = "Menu tree", .command = "frmMenu", .orderDisplay = 2})
        ' Delete takes an item ID string rather than an entity.
        MenuBus.Delete("02")
        Assert.Equal({"011", "012", "013"}, Children("01"))
        Assert.Equal("Menu tree", CType(MenuBus.getListMenuByParentID("01")("012"), MenuEntity).itemName)
        Assert.Equal(3, MenuBus.ListByIDParent("01").Tables(0).Rows.Count)
        Assert.Equal("013", MenuBus.GetItemByCommand("frmConfig").itemID)
        ' An unknown command is expected to yield an entity whose itemID is Nothing, rather than
        ' Nothing itself.
        Assert.Null(MenuBus.GetItemByCommand("frmNone").itemID)
        Assert.Equal("Users", MenuBus.ListDataByKey("011").Tables(0).Rows(0)("itemName"))
        Assert.Equal(4, MenuBus.ListData().Rows.Count)
        ' The list holds the four items left after 02 is deleted.
        Assert.Equal({"01", "011", "012", "013"}, MenuBus.ListOfsysmenuDB().Select(Function(m) m.itemID).ToArray())
        Assert.Equal(3, MenuBus.ListDataLimit().Rows.Count)
    End Sub

    <Fact>
    Public Sub ChildrenLimitedToTheUsersAuthorities()
        AuthoritiesBus.AddNew(New AuthoritiesEntity With {.userID = "u1", .itemID = "011", .RightValue = 1})
        AuthoritiesBus.AddNew(New AuthoritiesEntity With {.userID = "u1", .itemID = "013", .RightValue = 1})
        AuthoritiesBus.AddNew(New AuthoritiesEntity With {.userID = "u2", .itemID = "012", .RightValue = 1})
        ' The keys are sorted before comparing because the order of the keyed collection is not
        ' asserted; u1 holds rights on 011 and 013 but not on 012.
        Assert.Equal({"011", "013"}, MenuBus.getListMenuByParentID_UserID("01", "u1").Keys.Cast(Of String)().OrderBy(Function(k) k).ToArray())
        Assert.Equal("012", MenuBus.ListByIDParent_UserID("01", "u2").Tables(0).Rows(0)("itemID"))
        Assert.Empty(MenuBus.getListMenuByParentID_UserID("01", "u3"))
        ' u1 has no right on 01 itself, yet 01 is expected under the root, while 02 is not.
        Assert.Equal({"01"}, MenuBus.getListMenuByParentID_UserID("0", "u1").Keys.Cast(Of String)().ToArray())
    End Sub

    <Fact>
    Public Sub NewItemIDAndDisplayOrderUnderAParent()
        ' The new ID is the parent ID plus the next suffix: 013 is the highest under 01, giving
        ' 014, and an item with no children gets suffix 1, as in 0111.
        Assert.Equal("014", MenuBus.GetNewItemIDByParentID("01"))
        Assert.Equal("0111", MenuBus.GetNewItemIDByParentID("011"))
        ' Root "0" is not used as a prefix: 01 and 02 give 03, and once 09 exists the next ID is
        ' 10, that is 9 plus 1 in two digits.
        Assert.Equal("03", MenuBus.GetNewItemIDByParentID("0"))
        AddItem("09", "0", "Tools", Nothing, 3)
        Assert.Equal("10", MenuBus.GetNewItemIDByParentID("0"))
        ' The next order is one past the highest: 3 under 01 gives 4, and it is 1 when a parent
        ' has no children.
        Assert.Equal(4, MenuBus.GetNewOrderDisplayByParentID("01"))
        Assert.Equal(1, MenuBus.GetNewOrderDisplayByParentID("011"))
    End Sub

    <Fact>
    Public Sub OrderShiftsOnInsertRemoveIncreaseAndDecrease()
        Dim place As New MenuEntity With {.parentID = "01", .orderDisplay = 2}
        ' Only parentID and orderDisplay of place are set; items of 01 at order 2 and beyond are
        ' expected to move up one, which frees order 2 for 014.
        MenuBus.UpdateOrderDisplayForInsert(place)
        AddItem("014", "01", "Branches", "frmBranch", 2)
        Assert.Equal({"011", "014", "012", "013"}, Children("01"))
        MenuBus.Delete("014")
        ' Removing 014 from order 2 closes the gap, so 012 and 013 return to 2 and 3.
        MenuBus.UpdateOrderDisplayForRemove(place)
        Assert.Equal({1, 2, 3}, MenuBus.getListMenuByParentID_("01").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("orderDisplay"))).ToArray())
        ' Moving order 1 to 3 puts 011 last, and 012 and 013 each move up one place.
        MenuBus.UpdateOrderDisplayForIncrease(1, 3, place)
        Assert.Equal({"012", "013", "011"}, Children("01"))
        ' Moving order 3 back to 2 makes 011 and 013 trade places.
        MenuBus.UpdateOrderDisplayForDecrease(3, 2, place)
        Assert.Equal({"012", "011", "013"}, Children("01"))
        ' The shifts stay within place's parent, so the root's children keep their order.
        Assert.Equal({"01", "02"}, Children("0"))
    End Sub

    <Fact>
    Public Sub DragAndDropMovesTheItemWithItsChildrenAndAuthorities()
        AddItem("0131", "013", "Control texts", "frmControlText", 1)
        AddItem("021", "02", "Accounts", "frmAccount", 1)
        AuthoritiesBus.AddNew(New AuthoritiesEntity With {.userID = "u1", .itemID = "013", .RightValue = 1})
        AuthoritiesBus.AddNew(New AuthoritiesEntity With {.userID = "u1", .itemID = "0131", .RightValue = 1})
        ' 013 becomes 022 under 02, and its child 0131 is renamed by replacing the 013 prefix,
        ' giving 0221.
        MenuBus.UpdateByDrapDrop("013", "022", "02")
        Assert.Equal({"011", "012"}, Children("01"))
        Assert.Equal({"021", "022"}, Children("02"))
        Assert.Equal("frmConfig", MenuBus.GetItemByCommand("frmConfig").command)
        ' The moved item keeps its command and takes order 2, after 021 under 02.
        Assert.Equal(2, MenuBus.GetItemByCommand("frmConfig").orderDisplay)
        Assert.Equal({"0221"}, Children("022"))
        ' Rights follow the renamed items to 022 and 0221.
        Assert.NotNull(AuthoritiesBus.getItemByKey("u1", "022"))
        Assert.NotNull(AuthoritiesBus.getItemByKey("u1", "0221"))
    End Sub
End Class
