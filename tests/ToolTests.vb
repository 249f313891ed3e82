''' <summary>
''' Checks prepaid tools that are apportioned over months, their yearly balances, the monthly
''' entries the apportion produces, and the stop and damage records that end it. Deferred expenses
''' follow the same balance and entry pattern. The constructor seeds T1 (1200 over 12 months from
''' January 2024) and T2 (300 over 2 months from February 2024, hidden from 2025). It also seeds T3
''' (500 over 5 months from 2023), with a 2024 balance showing 450 already apportioned. The
''' Apportion helper turns a month's apportion table into stored ToolEntries. The apportion test
''' runs the months of 2024 in order before checking the balance queries.
''' </summary>
Public Class ToolTests
    Public Sub New()
        ' Clears the deferred expense tables as well, since the last tests use them.
        Database.Empty("Tool", "ApportionType", "ApportionTool", "Tool_balance", "ToolEntries", "StopApportionTool",
                       "DamageTool", "DE_balance", "DE_depEntries")
        ToolBus.AddNew(New ToolEntity With {.ID = "T1", .Name = "Drill", .StartDate = #1/15/2024#, .Amount = 1200, .Months = 12,
                                            .DebitAccountID = "627", .CreditAccountID = "242", .CurrencyID = "VND"})
        ToolBus.AddNew(New ToolEntity With {.ID = "T2", .Name = "Ladder", .StartDate = #2/1/2024#, .Amount = 300, .Months = 2,
                                            .DebitAccountID = "641", .CreditAccountID = "242", .CurrencyID = "VND", .HideYear = 2025})
        ToolBus.AddNew(New ToolEntity With {.ID = "T3", .Name = "Desk", .StartDate = #1/1/2023#, .Amount = 500, .Months = 5,
                                            .DebitAccountID = "642", .CreditAccountID = "242", .CurrencyID = "VND"})
        ' T3 opens 2024 with 450 of its 500 already apportioned, leaving 50 to spread.
        Tool_balanceBus.AddNew(New Tool_balanceEntity With {.ProductID = "T3", .Year = 2024, .Amount = 500, .ProgAppValue = 450})
    End Sub

    Private Shared Function Amounts(ByVal table As DataTable) As String()
        ' Yields ID=Amount strings in row order, so a whole month can be compared at once.
        Return table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("ID")) & "=" & CDbl(r("Amount"))).ToArray()
    End Function

    ' Saves the month's apportion table as the month's tool entries.
    Private Shared Function Apportion(ByVal month As Integer) As String()
        Dim table As DataTable = ToolBus.GetTableToolForApportion(month, 2024)
        For Each row As DataRow In table.Rows
            ' Each entry is built from its apportion row and numbered PB plus the month, the
            ' number later checked on the February entry.
            ToolEntriesBus.AddNew(New ToolEntriesEntity(row) With {.Number = "PB" & month})
        Next
        Return Amounts(table)
    End Function

    <Fact>
    Public Sub ToolsAreAddedChangedListedAndRemoved()
        ToolBus.Update(New ToolEntity With {.ID = "T2", .Name = "Step ladder", .Amount = 300, .Months = 3})
        ' Save inserts T4 because it was not stored.
        ToolBus.Save(New ToolEntity With {.ID = "T4", .Name = "Saw", .Months = 1})
        ToolBus.Delete(New ToolEntity With {.ID = "T3"})
        Assert.Equal({"T1", "T2", "T4"}, ToolBus.GetListArr().Cast(Of ToolEntity)().Select(Function(t) t.ID).ToArray())
        Assert.Equal(3, ToolBus.GetItemByKey("T2").Months)
        Assert.Equal("Step ladder", CType(ToolBus.GetListHash()("T2"), ToolEntity).Name)
        Assert.Equal("Tool", ToolBus.GetListTable().TableName)
        Assert.True(ToolBus.isExist("T4"))
        Assert.False(ToolBus.isExist("T3"))
        Assert.Null(ToolBus.GetItemByKey("T3"))
    End Sub

    <Fact>
    Public Sub AToolIsHiddenFromItsHideYearOn()
        ' T2's HideYear is 2025, so it is listed for 2024 but not from 2025 on; the other tools
        ' have no hide year set.
        Assert.Equal({"T1", "T2", "T3"}, ToolBus.ListDataNotHide(2024).Cast(Of ToolEntity)().Select(Function(t) t.ID).ToArray())
        Assert.Equal({"T1", "T3"}, ToolBus.ListDataNotHide(2025).Cast(Of ToolEntity)().Select(Function(t) t.ID).ToArray())
    End Sub

    <Fact>
    Public Sub EachMonthApportionsAnEqualPartFromTheStartUntilTheValueIsSpent()
        ' January: T1 takes 1200 / 12 = 100, T2 has not started, and T3 takes its remaining 500 -
        ' 450 = 50.
        Assert.Equal({"T1=100", "T3=50"}, Apportion(1))
        ' February: T1 takes 100 and T2 takes 300 / 2 = 150; T3 has nothing left after January's
        ' 50.
        Assert.Equal({"T1=100", "T2=150"}, Apportion(2))
        Assert.Equal({"T1=100", "T2=150"}, Apportion(3))
        ' By April T2 has taken 150 twice, its full 300, so only T1 remains.
        Assert.Equal({"T1=100"}, Apportion(4))
        Assert.Equal(150, Tool_balanceBus.GetApportionValueByMonth_Year("T2", 3, 2024))
        ' No T2 entry exists for January, so the month's value is 0.
        Assert.Equal(0, Tool_balanceBus.GetApportionValueByMonth_Year("T2", 1, 2024))
        ' February total across tools: 100 + 150 = 250.
        Assert.Equal(250, Tool_balanceBus.GetTotalAppValueByMonth_Year(2, 2024))
        ' The progressive value includes the month asked for: three months of 100 for T1.
        Assert.Equal(300, Tool_balanceBus.GetProgressiveAppValueByMonth_Year("T1", 3, 2024))
        ' T3: the opening 450 plus January's 50.
        Assert.Equal(500, Tool_balanceBus.GetProgressiveAppValueByMonth_Year("T3", 4, 2024))
        Dim entry As ToolEntriesEntity = ToolEntriesBus.GetItemByKey("T1", 2, 2024)
        ' The entry copies the tool's debit and credit accounts and carries the helper's number.
        Assert.Equal({"627", "242", "PB2"}, {entry.DebitAccountID, entry.CreditAccountID, entry.Number})
        ' An entry is dated the last day of its month, here 29 February in the leap year 2024.
        Assert.Equal(#2/29/2024#, entry.Date)
    End Sub

    <Fact>
    Public Sub AStoppedOrDamagedToolIsNotApportionedFromThatMonthOn()
        StopApportionToolBus.AddNew(New StopApportionToolEntity With {.ProductID = "T1", .StopDate = #3/10/2024#})
        ' Save inserts this stop since T3 had none.
        StopApportionToolBus.Save(New StopApportionToolEntity With {.ProductID = "T3", .StopDate = #5/1/2023#})
        DamageToolBus.AddNew(New DamageToolEntity With {.ProductID = "T2", .DamageDate = #3/20/2024#})
        ' No entries are stored in this test, so T3 would still have 50 left, but its 2023 stop
        ' keeps it out; T1 and T2 are stopped or damaged only from March, so February is
        ' untouched.
        Assert.Equal({"T1=100", "T2=150"}, Amounts(ToolBus.GetTableToolForApportion(2, 2024)))
        ' T1 stops on 10 March and T2 is damaged on 20 March, and a date inside the month already
        ' excludes the whole month.
        Assert.Empty(Amounts(ToolBus.GetTableToolForApportion(3, 2024)))
        StopApportionToolBus.Delete(New StopApportionToolEntity With {.ProductID = "T1"})
        ' Removing T1's stop brings back its 100; T2 stays out as damaged.
        Assert.Equal({"T1=100"}, Amounts(ToolBus.GetTableToolForApportion(3, 2024)))
    End Sub

    <Fact>
    Public Sub StopsAndDamagesAreStoredByTool()
        StopApportionToolBus.AddNew(New StopApportionToolEntity With {.ProductID = "T1", .StopDate = #3/10/2024#})
        StopApportionToolBus.AddNew(New StopApportionToolEntity With {.ProductID = "T2", .StopDate = #6/1/2024#})
        ' Stops are keyed by ProductID, so this replaces T2's date and description.
        StopApportionToolBus.Update(New StopApportionToolEntity With {.ProductID = "T2", .StopDate = #7/1/2024#, .Description = "Lent"})
        Assert.Equal("Lent", StopApportionToolBus.GetItemByKey("T2").Description)
        Assert.Equal(2, StopApportionToolBus.GetListArr().Count)
        ' The period filters on StopDate: T1's 10 March falls inside, and T2's 1 July falls after
        ' 30 June.
        Assert.Equal({"T1"}, StopApportionToolBus.ListInTimePeriod(#3/1/2024#, #6/30/2024#).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("ProductID"))).ToArray())
        Assert.True(StopApportionToolBus.isExist("T1"))
        Assert.Null(StopApportionToolBus.GetItemByKey("T3"))

        DamageToolBus.AddNew(New DamageToolEntity With {.ProductID = "T1", .DamageDate = #4/1/2024#})
        DamageToolBus.Save(New DamageToolEntity With {.ProductID = "T2", .DamageDate = #5/1/2024#})
        DamageToolBus.Update(New DamageToolEntity With {.ProductID = "T1", .DamageDate = #4/2/2024#, .Description = "Broken"})
        ' Deletes by ProductID alone, leaving only T1's damage.
        DamageToolBus.Delete(New DamageToolEntity With {.ProductID = "T2"})
        Assert.Equal("Broken", DamageToolBus.GetItemByKey("T1").Description)
        Assert.Equal("DamageTool", DamageToolBus.GetListTable().TableName)
        Assert.Equal(1, DamageToolBus.GetListArr().Count)
        Assert.False(DamageToolBus.isExist("T2"))
    End Sub

    <Fact>
    Public Sub ToolEntriesAreKeyedByToolMonthAndYear()
        Apportion(1)
        ' After these calls, January holds T1 100 and T3 50, and February holds T1 100 and T2 150.
        Apportion(2)
        ToolEntriesBus.Update(New ToolEntriesEntity With {.ID = "T1", .Month = 2, .Year = 2024, .Amount = 90, .ConvertedAmount = 90})
        ' Save adds a February entry for T3, which had none that month.
        ToolEntriesBus.Save(New ToolEntriesEntity With {.ID = "T3", .Month = 2, .Year = 2024, .Amount = 10})
        ToolEntriesBus.Delete(New ToolEntriesEntity With {.ID = "T2", .Month = 2, .Year = 2024})
        Assert.Equal(100, ToolEntriesBus.GetItemByKey("T1", 1, 2024).Amount)
        Assert.Equal(90, ToolEntriesBus.GetItemByKey("T1", 2, 2024).Amount)
        Assert.Null(ToolEntriesBus.GetItemByKey("T2", 2, 2024))
        ' February now lists T1 at its updated 90 and the new T3 10, since T2 was deleted.
        Assert.Equal({"T1=90", "T3=10"}, Amounts(ToolEntriesBus.ListByMonth_Year(2, 2024)))
        Assert.True(ToolEntriesBus.isExist("T3", 2, 2024))
        ToolEntriesBus.DeleteByMonth_Year(2, 2024)
        ' Only the two January entries remain after February is cleared.
        Assert.Equal(2, ToolEntriesBus.GetListArr().Count)
        Assert.Equal("ToolEntries", ToolEntriesBus.GetListTable().TableName)
        Assert.False(ToolEntriesBus.isExist("T1", 2, 2024))
    End Sub

    <Fact>
    Public Sub ToolBalancesAreKeyedByToolAndYear()
        ' Balances are keyed by ProductID and Year, so this 2025 row sits beside T3's seeded 2024
        ' row.
        Tool_balanceBus.AddNew(New Tool_balanceEntity With {.ProductID = "T3", .Year = 2025, .Amount = 500, .ProgAppValue = 500})
        Tool_balanceBus.Save(New Tool_balanceEntity With {.ProductID = "T1", .Year = 2025, .Amount = 1200, .ProgAppValue = 1100})
        Tool_balanceBus.Update(New Tool_balanceEntity With {.ProductID = "T3", .Year = 2024, .Amount = 500, .ProgAppValue = 400})
        Tool_balanceBus.Delete(New Tool_balanceEntity With {.ProductID = "T3", .Year = 2025})
        Assert.Equal(400, Tool_balanceBus.GetItemByKey("T3", 2024).ProgAppValue)
        ' With no 2025 entries stored, T1's progressive value for January 2025 is its opening
        ' 1100.
        Assert.Equal(1100, Tool_balanceBus.GetProgressiveAppValueByMonth_Year("T1", 1, 2025))
        ' T3 2025 was deleted, leaving T3 2024 and T1 2025.
        Assert.Equal(2, Tool_balanceBus.GetListArr().Count)
        Assert.True(Tool_balanceBus.isExist("T1", 2025))
        Assert.False(Tool_balanceBus.isExist("T3", 2025))
    End Sub

    <Fact>
    Public Sub ApportionTypesAndToolAccountsAreStored()
        ApportionTypeBus.AddNew(New ApportionTypeEntity With {.ID = 1, .Name = "Once"})
        ApportionTypeBus.Save(New ApportionTypeEntity With {.ID = 2, .Name = "Monthly"})
        ApportionTypeBus.Update(New ApportionTypeEntity With {.ID = 1, .Name = "At once"})
        Assert.Equal("At once", ApportionTypeBus.GetItemByKey(1).Name)
        Assert.True(ApportionTypeBus.isExist(2))
        ApportionTypeBus.Delete(New ApportionTypeEntity With {.ID = 2})
        Assert.Equal(1, ApportionTypeBus.GetListArr().Count)

        ApportionToolBus.AddNew(New ApportionToolEntity With {.ID = "A1", .ProductID = "T1", .AccountID = "627", .Rate = 60})
        ' T1 is split over two accounts, 60 and 40 by Rate.
        ApportionToolBus.AddNew(New ApportionToolEntity With {.ID = "A2", .ProductID = "T1", .AccountID = "641", .Rate = 40})
        ApportionToolBus.Save(New ApportionToolEntity With {.ID = "A3", .ProductID = "T2", .AccountID = "642", .Rate = 100})
        ApportionToolBus.Update(New ApportionToolEntity With {.ID = "A2", .ProductID = "T1", .AccountID = "642", .Rate = 40})
        Assert.Equal("642", ApportionToolBus.GetItemByKey("A2").AccountID)
        Assert.Equal(2, ApportionToolBus.ListByProductID("T1").Rows.Count)
        ' Removes both T1 rows at once; deleting the unknown A9 next leaves the table as it was,
        ' with only A3.
        ApportionToolBus.DeleteByProductID("T1")
        ApportionToolBus.Delete(New ApportionToolEntity With {.ID = "A9"})
        Assert.Equal({"A3"}, ApportionToolBus.GetListArr().Cast(Of ApportionToolEntity)().Select(Function(a) a.ID).ToArray())
        Assert.False(ApportionToolBus.isExist("A1"))
    End Sub

    <Fact>
    Public Sub DeferredExpensesSumTheirEntriesOnTheOpeningBalance()
        ' D1 opens 2024 with 300 already apportioned; D2 is saved with no opening amount.
        DE_balanceBus.AddNew(New DE_balanceEntity With {.DEID = "D1", .Year = 2024, .Name = "Rent", .Amount = 1200, .ProgAppValue = 300})
        DE_balanceBus.Save(New DE_balanceEntity With {.DEID = "D2", .Year = 2024, .Name = "Repair", .Amount = 600})
        ' Update rewrites D2's row with its months, accounts and currency, as the joined string
        ' below shows.
        DE_balanceBus.Update(New DE_balanceEntity With {.DEID = "D2", .Year = 2024, .Name = "Repairs", .Amount = 600, .Months = 6,
                                                        .DebitAccountID = "6427", .CreditAccountID = "2429", .CurrencyID = "VND"})
        For month As Integer = 1 To 3
            ' D1 gets 100 and D2 gets 50 in each of January to March; Save inserts D2's entries
            ' since none exist.
            DE_depEntriesBus.AddNew(New DE_depEntriesEntity With {.ID = "D1", .Month = month, .Year = 2024, .Amount = 100, .ConvertedAmount = 100})
            DE_depEntriesBus.Save(New DE_depEntriesEntity With {.ID = "D2", .Month = month, .Year = 2024, .Amount = 50, .ConvertedAmount = 50})
        Next
        DE_depEntriesBus.Update(New DE_depEntriesEntity With {.ID = "D2", .Month = 2, .Year = 2024, .Amount = 70, .ConvertedAmount = 70})
        ' The month's value is the stored entry, now 70 for D2 in February, and 0 in April, which
        ' has no entry.
        Assert.Equal(70, DE_balanceBus.GetApportionValueByMonth_Year("D2", 2, 2024))
        Assert.Equal(0, DE_balanceBus.GetApportionValueByMonth_Year("D2", 4, 2024))
        ' February total: D1 100 + D2 70 = 170.
        Assert.Equal(170, DE_balanceBus.GetTotalAppValueByMonth_Year(2, 2024))
        ' D1 through February: opening 300 + 100 + 100 = 500.
        Assert.Equal(500, DE_balanceBus.GetProgressiveAppValueByMonth_Year("D1", 2, 2024))
        ' D2 through March: 50 + 70 + 50 = 170, with no opening amount set.
        Assert.Equal(170, DE_balanceBus.GetProgressiveAppValueByMonth_Year("D2", 3, 2024))
        Dim d2 As DE_balanceEntity = DE_balanceBus.GetItemByKey("D2", 2024)
        Assert.Equal("Repairs 6 6427 2429 VND", String.Join(" ", {d2.Name, CStr(d2.Months), d2.DebitAccountID, d2.CreditAccountID, d2.CurrencyID}))
        Assert.True(DE_balanceBus.isExist("D1", 2024))
        DE_balanceBus.Delete(New DE_balanceEntity With {.DEID = "D1", .Year = 2024})
        Assert.Equal("DE_balance", DE_balanceBus.GetListTable().TableName)
        ' Only D2 remains after D1 is deleted.
        Assert.Equal(1, DE_balanceBus.GetListArr().Count)
    End Sub

    <Fact>
    Public Sub EntryKeysKeepTheIDApartFromTheMonth()
        ' "T1" in November and "T11" in January join to the same text without a separator.
        ToolEntriesBus.Save(New ToolEntriesEntity With {.ID = "T1", .Month = 11, .Year = 2024, .Amount = 1})
        ToolEntriesBus.Save(New ToolEntriesEntity With {.ID = "T11", .Month = 1, .Year = 2024, .Amount = 2})
        Assert.Equal(2, ToolEntriesBus.GetListHash().Count)
        ' Joined without a separator, T1 in January 2024 would read T112024, the same text as T11
        ' in January, so a False here shows the key parts are kept apart.
        Assert.False(ToolEntriesBus.isExist("T1", 1, 2024))
        DE_depEntriesBus.Save(New DE_depEntriesEntity With {.ID = "D1", .Month = 11, .Year = 2024, .Amount = 1})
        DE_depEntriesBus.Save(New DE_depEntriesEntity With {.ID = "D11", .Month = 1, .Year = 2024, .Amount = 2})
        Assert.Equal(2, DE_depEntriesBus.GetListHash().Count)
        ' D1 in January and D11 in January would likewise join to the same text without a
        ' separator.
        Assert.False(DE_depEntriesBus.isExist("D1", 1, 2024))
    End Sub

    <Fact>
    Public Sub DeferredExpenseEntriesAreKeyedByExpenseMonthAndYear()
        For month As Integer = 1 To 2
            ' D1 gets 100 and 200, and D2 gets 10 and 20, for January and February.
            DE_depEntriesBus.AddNew(New DE_depEntriesEntity With {.ID = "D1", .Month = month, .Year = 2024, .Amount = 100 * month})
            DE_depEntriesBus.AddNew(New DE_depEntriesEntity With {.ID = "D2", .Month = month, .Year = 2024, .Amount = 10 * month})
        Next
        DE_depEntriesBus.Delete(New DE_depEntriesEntity With {.ID = "D2", .Month = 1, .Year = 2024})
        Assert.Equal(200, DE_depEntriesBus.GetItemByKey("D1", 2, 2024).Amount)
        Assert.Null(DE_depEntriesBus.GetItemByKey("D2", 1, 2024))
        ' With D2's January entry deleted, January lists only D1.
        Assert.Equal({"D1=100"}, Amounts(DE_depEntriesBus.ListByMonth_Year(1, 2024)))
        Assert.True(DE_depEntriesBus.isExist("D2", 2, 2024))
        DE_depEntriesBus.DeleteByMonth_Year(2, 2024)
        Assert.Equal("DE_depEntries", DE_depEntriesBus.GetListTable().TableName)
        ' Clearing February leaves only D1's January entry.
        Assert.Equal(1, DE_depEntriesBus.GetListArr().Count)
        Assert.False(DE_depEntriesBus.isExist("D1", 2, 2024))
    End Sub
End Class
