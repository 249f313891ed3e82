''' <summary>
''' These xUnit tests cover the user, authority and user-branch business classes. The constructor
''' empties the three tables and seeds two users, three authority rows and three branch links before
''' each test, so every test starts from the same rows. Each test writes through Update, Save,
''' AddNew or Delete and then checks the result through the list, key and hash reads.
''' </summary>
Public Class UserTests
    Public Sub New()
        ' Emptying all three tables first means each test sees only the rows seeded below,
        ' whatever earlier tests wrote.
        Database.Empty("AppUser", "Authorities", "User_Branch")
        UserBus.AddNew(New UserEntity With {.userID = "u1", .userName = "An", .passWord = "a1"})
        UserBus.AddNew(New UserEntity With {.userID = "u2", .userName = "Binh", .passWord = "b2"})
        ' u1 gets items 011 (right 1) and 012 (right 3), and u2 gets 011 only; the counts of 3
        ' asserted later start from these three rows.
        AuthoritiesBus.AddNew(New AuthoritiesEntity With {.userID = "u1", .itemID = "011", .RightValue = 1})
        AuthoritiesBus.AddNew(New AuthoritiesEntity With {.userID = "u1", .itemID = "012", .RightValue = 3})
        AuthoritiesBus.AddNew(New AuthoritiesEntity With {.userID = "u2", .itemID = "011", .RightValue = 1})
        ' u1 is linked to B1 as primary and to B2 without IsPrimary set, and u2 to B2 as primary;
        ' the False lookup for u1 later finds B2.
        User_BranchBus.AddNew(New User_BranchEntity With {.UserID = "u1", .BranchID = "B1", .IsPrimary = True})
        User_BranchBus.AddNew(New User_BranchEntity With {.UserID = "u1", .BranchID = "B2"})
        User_BranchBus.AddNew(New User_BranchEntity With {.UserID = "u2", .BranchID = "B2", .IsPrimary = True})
    End Sub

    <Fact>
    Public Sub UsersAreWrittenAndListed()
        ' Update renames u2. Save inserts the new u3 and renames the existing u1, so Save covers
        ' both cases. Deleting u3 leaves exactly the two renamed users.
        UserBus.Update(New UserEntity With {.userID = "u2", .userName = "Binh Tran", .passWord = "b2"})
        UserBus.Save(New UserEntity With {.userID = "u3", .userName = "Chi", .passWord = "c3"})
        UserBus.Save(New UserEntity With {.userID = "u1", .userName = "An Le", .passWord = "a1"})
        UserBus.Delete("u3")
        Assert.Equal({"An Le", "Binh Tran"}, UserBus.ListOfusersDB().Select(Function(u) u.userName).ToArray())
        Assert.Equal("AppUser", UserBus.GetListTable().TableName)
        Assert.Equal(2, UserBus.ListData().Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub LookupsByKeyAndByPassword()
        Assert.Equal("An", UserBus.ListDataByKey("u1").Tables(0).Rows(0)("userName"))
        Assert.Equal("Binh", UserBus.ListDataByUserID("u2").Tables(0).Rows(0)("userName"))
        ' A row comes back only when both id and password match, so a wrong password and an
        ' unknown id both give zero rows.
        Assert.Equal(1, UserBus.ListDataByUserIDPassWord("u1", "a1").Tables(0).Rows.Count)
        Assert.Equal(0, UserBus.ListDataByUserIDPassWord("u1", "b2").Tables(0).Rows.Count)
        Assert.Equal(0, UserBus.ListDataByUserIDPassWord("u9", "a1").Tables(0).Rows.Count)
        Assert.Equal("An", UserBus.GetItemByKey("u1").userName)
        ' A user that does not exist gives back the lookup entity.
        Dim missing As UserEntity = UserBus.GetItemByKey("u9")
        Assert.Equal("u9", missing.userID)
        Assert.Null(missing.userName)
    End Sub

    <Fact>
    Public Sub AuthoritiesAreWrittenAndReadByUserAndKey()
        ' Update sets u1/012 to 5. Save inserts the new pair u2/012 and overwrites u1/011 with 4.
        ' Delete removes u2/011 by its two keys, which leaves three rows.
        AuthoritiesBus.Update(New AuthoritiesEntity With {.userID = "u1", .itemID = "012", .RightValue = 5})
        AuthoritiesBus.Save(New AuthoritiesEntity With {.userID = "u2", .itemID = "012", .RightValue = 2})
        AuthoritiesBus.Save(New AuthoritiesEntity With {.userID = "u1", .itemID = "011", .RightValue = 4})
        AuthoritiesBus.Delete(New AuthoritiesEntity With {.userID = "u2", .itemID = "011"})
        Assert.Equal(5, AuthoritiesBus.getItemByKey("u1", "012").RightValue)
        Assert.Equal(4, AuthoritiesBus.getItemByKey("u1", "011").RightValue)
        ' A deleted pair gives Nothing here, unlike the user lookup, which returns an entity
        ' holding only the id.
        Assert.Null(AuthoritiesBus.getItemByKey("u2", "011"))
        Assert.Equal({"011", "012"}, AuthoritiesBus.getListByUserID("u1").Cast(Of AuthoritiesEntity)().Select(Function(a) a.itemID).ToArray())
        Assert.Equal(3, AuthoritiesBus.getList().Count)
        Assert.Equal(3, AuthoritiesBus.ListOfAuthoritiesEntity().Count)
        Assert.Equal("Authorities", AuthoritiesBus.getListTable().TableName)
    End Sub

    <Fact>
    Public Sub BothDeletesByUserRemoveOnlyThatUsersAuthorities()
        ' This call removes only u1's rows; u1 is then re-added so the second delete call can be
        ' checked for the same rule.
        AuthoritiesBus.DeleteListByUserID("u1")
        Assert.Equal({"u2"}, AuthoritiesBus.getList().Cast(Of AuthoritiesEntity)().Select(Function(a) a.userID).ToArray())
        AuthoritiesBus.AddNew(New AuthoritiesEntity With {.userID = "u1", .itemID = "011", .RightValue = 1})
        AuthoritiesBus.DeleteByUserID("u2")
        Assert.Equal({"u1"}, AuthoritiesBus.getList().Cast(Of AuthoritiesEntity)().Select(Function(a) a.userID).ToArray())
    End Sub

    <Fact>
    Public Sub BranchesOfAUserWithThePrimaryOne()
        ' True returns the primary link B1, and False returns u1's other link B2.
        Assert.Equal("B1", User_BranchBus.GetItemByUser_Primary("u1", True).BranchID)
        Assert.Equal("B2", User_BranchBus.GetItemByUser_Primary("u1", False).BranchID)
        Assert.Equal({"B1", "B2"}, User_BranchBus.ListByUserID("u1").Cast(Of User_BranchEntity)().Select(Function(b) b.BranchID).ToArray())
        Assert.Equal({"u1", "u2"}, User_BranchBus.ListByBranchID("B2").Cast(Of User_BranchEntity)().Select(Function(b) b.UserID).ToArray())
        ' isExist takes UserID and BranchID joined into one string, so u1 with B2 is "u1B2".
        Assert.True(User_BranchBus.isExist("u1B2"))
        Assert.False(User_BranchBus.isExist("u2B1"))
        Assert.Equal(3, User_BranchBus.GetListArr().Count)
        ' "u1B" with "2" joins to the same text as "u1" with "B2".
        User_BranchBus.AddNew(New User_BranchEntity With {.UserID = "u1B", .BranchID = "2"})
        Assert.True(User_BranchBus.isExist("u1B2"))
        Assert.Equal("User_Branch", User_BranchBus.GetListTable().TableName)
        Assert.Null(User_BranchBus.GetItemByKey("u2", "B1"))
    End Sub

    <Fact>
    Public Sub BranchRowsAreWrittenAndDeletedByUser()
        ' B1 loses primary, Save sets B2 primary on the existing row and adds u2/B3, and u2/B2 is
        ' deleted. The hash keys are the joined ids u1B1, u1B2 and u2B3.
        User_BranchBus.Update(New User_BranchEntity With {.UserID = "u1", .BranchID = "B1", .IsPrimary = False})
        User_BranchBus.Save(New User_BranchEntity With {.UserID = "u1", .BranchID = "B2", .IsPrimary = True})
        User_BranchBus.Save(New User_BranchEntity With {.UserID = "u2", .BranchID = "B3"})
        User_BranchBus.Delete(New User_BranchEntity With {.UserID = "u2", .BranchID = "B2"})
        Assert.False(User_BranchBus.GetItemByKey("u1", "B1").IsPrimary)
        Assert.True(User_BranchBus.GetItemByKey("u1", "B2").IsPrimary)
        Assert.Equal({"u1B1", "u1B2", "u2B3"}, User_BranchBus.GetListHash().Keys.Cast(Of String)().OrderBy(Function(k) k).ToArray())
        ' Deleting u1's links leaves only u2's link to B3.
        User_BranchBus.DeleteByUserID("u1")
        Assert.Equal({"u2B3"}, User_BranchBus.GetListHash().Keys.Cast(Of String)().ToArray())
    End Sub
End Class
