''' <summary>
''' Closing-entry definitions and the closing entries of March 2035: a sale of 1000 (on object
''' K1), its cost of 600, input VAT of 50, output VAT of 100 and a purchase cost of 30, written as
''' closing entries of the kind 'Other'. The year and the accounts are kept apart from the other
''' test classes.
''' </summary>
Public Class CloseEntriesTests
    Public Sub New()
        ' Each test starts from only the definitions and entries made below, because closing runs
        ' and the rollover write into these tables.
        Database.Empty("CloseEntries", "AutoCloseEntries", "CloseBalance")
        ' Balance rows are removed from 2035 on, which also clears the 2036 openings that the
        ' rollover test writes.
        Database.Execute("DELETE FROM AccBalance WHERE Year >= 2035")
        Database.Execute("DELETE FROM AccDt1Balance WHERE Year >= 2035")
        ' Each definition moves the balance of its first account into its second. The last
        ' argument is the kind, which decides whether the profit, VAT or purchase-cost run picks
        ' it up.
        Definition(1, "Revenue to result", "5119", "9119", "Profit")
        Definition(2, "Cost of sales to result", "6329", "9119", "Profit")
        Definition(3, "Result to retained earnings", "9119", "4219", "Profit")
        Definition(4, "VAT offset", "1339", "33319", "Vat")
        Definition(5, "Purchase costs to cost of sales", "15629", "6329", "PurchasingExpense")
        Entry("1", "1319", "K1", "5119", 1000, 1)
        Entry("2", "6329", Nothing, "1569", 600, 1)
        Entry("3", "1339", Nothing, "3319", 50, 1)
        Entry("4", "1319", Nothing, "33319", 100, 1)
        Entry("5", "15629", Nothing, "3319", 30, 1)
        ' Entry 6 has status 0, and the asserts below show it counts nowhere: not in the preview,
        ' not in balances (1319 ends at 1000 + 100 = 1100, not 8877) and not in the month-end
        ' table.
        Entry("6", "1319", Nothing, "5119", 7777, 0)
    End Sub

    Private Shared Sub Definition(ByVal id As Integer, ByVal name As String, ByVal fromAccount As String, ByVal toAccount As String, ByVal kind As String)
        CloseEntriesBus.AddNew(New CloseEntriesEntity With {.ID = id, .Name = name, .FromAccountID = fromAccount, .ToAccountID = toAccount, .Kind = kind})
    End Sub

    Private Shared Sub Entry(ByVal line As String, ByVal debit As String, ByVal debitDetail1 As String, ByVal credit As String,
                             ByVal amount As Double, ByVal status As Integer, Optional ByVal month As Integer = 3)
        ' Every entry shares the number KC0335 and passes the amount twice after the currency. The
        ' month defaults to March, and only the April entry of the rollover test overrides it.
        AutoCloseEntriesBus.InsertOther("KC0335", line, debit, debitDetail1, Nothing, credit, Nothing, Nothing, "VND", amount, amount,
                                        "March", 1, #3/31/2035#, "admin", status, month, 2035)
    End Sub

    ' The converted balance of the account at the end of March 2035: debit positive.
    Private Shared Function Balance(ByVal account As String) As Double
        Return CDbl(GlobalBus.getBalanceObjectByString(account, "", "", Nothing, #3/31/2035#))
    End Function

    <Fact>
    Public Sub DefinitionsAreStoredSearchedAndRenumbered()
        ' Update changes only the name here. Save with an ID not yet stored inserts a definition,
        ' and because no Kind is given it comes back as Profit.
        CloseEntriesBus.Update(New CloseEntriesEntity With {.ID = "4", .Name = "VAT", .FromAccountID = "1339", .ToAccountID = "33319", .Kind = "Vat"})
        CloseEntriesBus.Save(New CloseEntriesEntity With {.ID = "12", .Name = "Other income", .FromAccountID = "7119", .ToAccountID = "9119"})
        CloseEntriesBus.Delete(New CloseEntriesEntity With {.ID = "2"})
        ' IDs come back in numeric order, so 12 follows 5; text order would put it before 3.
        Assert.Equal({"1", "3", "4", "5", "12"}, CloseEntriesBus.GetListArr().Cast(Of CloseEntriesEntity)().Select(Function(e) e.ID).ToArray())
        Assert.Equal("VAT", CloseEntriesBus.GetItemByKey(4).Name)
        Assert.Equal("Profit", CloseEntriesBus.GetItemByKey(12).Kind)
        Assert.Null(CloseEntriesBus.GetItemByKey(2))
        ' The search matches part of the ID, so 12 is found along with 1.
        Assert.Equal({"1", "12"}, CloseEntriesBus.SearchByID("1").Cast(Of CloseEntriesEntity)().Select(Function(e) e.ID).ToArray())
        ' Renumbering 12 to 20 raises the highest ID to 20 and leaves 5 definitions, with none
        ' under the old number.
        CloseEntriesBus.UpdateID(12, 20)
        Assert.Equal(20, CloseEntriesBus.GetMaxID())
        Assert.True(CloseEntriesBus.isExist("20"))
        Assert.False(CloseEntriesBus.isExist("12"))
        Assert.Equal(5, CloseEntriesBus.GetListTable().Rows.Count)
    End Sub

    <Fact>
    Public Sub AnUpdateThatNamesNoKindKeepsTheKind()
        ' Neither Update nor Save of an existing definition resets Kind when none is given.
        ' Compare the new definition 12 above, which Save stored as Profit.
        CloseEntriesBus.Update(New CloseEntriesEntity With {.ID = "5", .Name = "Purchase costs", .FromAccountID = "15629", .ToAccountID = "6329"})
        CloseEntriesBus.Save(New CloseEntriesEntity With {.ID = "4", .Name = "VAT", .FromAccountID = "1339", .ToAccountID = "33319"})
        Assert.Equal({"PurchasingExpense", "Vat"}, {CloseEntriesBus.GetItemByKey(5).Kind, CloseEntriesBus.GetItemByKey(4).Kind})
    End Sub

    <Fact>
    Public Sub ProfitClosesEachDefinitionOnTheBalanceLeftByThoseBefore()
        ' The preview lists all five definitions, of every kind, from the balances as posted. 9119
        ' has no postings yet, so its closing to 4219 shows 0.
        Dim preview As DataTable = GlobalBus.getCloseEntries(3, 2035)
        Assert.Equal({"5119>9119=1000", "9119>6329=600", "9119>4219=0", "33319>1339=50", "6329>15629=30"},
                     preview.Rows.Cast(Of DataRow)().Select(Function(r) r("DebitAccountID") & ">" & r("CreditAccountID") & "=" & CDbl(r("Amount"))).ToArray())
        ' Written twice: the second run takes the place of the first.
        AutoCloseEntriesBus.InsertProfit("KC0335P", "P", #3/31/2035#, "admin", 1, 3, 2035)
        ' The Profit definitions close in order, each on what the ones before left. 5119's credit
        ' 1000 goes to 9119, then 6329's debit 600 goes to 9119, leaving 9119 at credit 400, which
        ' moves to 4219 as -400. Had the second run added to the first, 4219 would read -800.
        AutoCloseEntriesBus.InsertProfit("KC0335P", "P", #3/31/2035#, "admin", 1, 3, 2035)
        Assert.Equal({0.0, 0.0, 0.0, -400.0}, {Balance("5119"), Balance("6329"), Balance("9119"), Balance("4219")})
        Assert.Equal(1100.0, Balance("1319"))
        ' VAT and purchase costs close only the definitions of their kind.
        AutoCloseEntriesBus.InsertVat("KC0335V", "V", #3/31/2035#, "admin", 1, 3, 2035)
        ' Only definition 4 closes here. 1339's debit 50 moves onto 33319, which falls from credit
        ' 100 to credit 50, while 4219 stays at -400.
        Assert.Equal({0.0, -50.0, -400.0}, {Balance("1339"), Balance("33319"), Balance("4219")})
        AutoCloseEntriesBus.PurchasingExpense("KC0335E", "E", #3/31/2035#, "admin", 1, 3, 2035)
        ' The profit run emptied 6329, so it now holds only the 30 moved from 15629.
        Assert.Equal({0.0, 30.0}, {Balance("15629"), Balance("6329")})
    End Sub

    <Fact>
    Public Sub MonthEndBalancesAndTheNextYearsOpeningComeFromOpeningAndPostings()
        ' An opening debit of 500 for 1319 is added, along with a 2036 row for an account with no
        ' 2035 balance.
        AccBalanceBus.AddNew(New AccBalanceEntity With {.AccountID = "1319", .CurrencyID = "VND", .Year = 2035, .OpenDebitVND = 500, .OpenDebitCurrency = 500})
        AccBalanceBus.AddNew(New AccBalanceEntity With {.AccountID = "8889", .CurrencyID = "VND", .Year = 2036, .OpenDebitVND = 1})
        ' This April entry falls outside the March month-end figures but inside the year carried
        ' forward.
        Entry("7", "1319", Nothing, "5119", 200, 1, 4)
        GlobalBus.UpdateCloseBalance(3, 2035)
        ' 500 opening + 1000 + 100 from March = 1600; entry 6 and the April 200 are left out.
        Assert.Equal(1600.0, CDbl(Database.Scalar("SELECT DebitVND FROM CloseBalance WHERE AccountID = '1319' AND Year = 2035 AND Month = 3")))
        Assert.Equal(1000.0, CDbl(Database.Scalar("SELECT CreditVND FROM CloseBalance WHERE AccountID = '5119' AND Year = 2035 AND Month = 3")))
        GlobalBus.UpdateBalanceToNextYear(2035)
        Dim opening As AccBalanceEntity = AccBalanceBus.GetItemByKey("1319", "VND", 2036)
        ' 500 + 1000 + 100 + 200 = 1800 for the whole year; in the same way 5119 carries credit
        ' 1000 + 200 = 1200.
        Assert.Equal(1800.0, AccBalanceBus.GetOpenDebitVND(opening))
        Assert.Equal(1200.0, AccBalanceBus.GetOpenCreditVND(New AccBalanceEntity With {.AccountID = "5119", .CurrencyID = "VND", .Year = 2036}))
        ' Only entry 1 names object K1, so the detail opening of 1319 for K1 is 1000.
        Assert.Equal(1000.0, AccDt1BalanceBus.GetOpenDebitVND(New AccDt1BalanceEntity With {.AccountID = "1319", .Detail1ID = "K1", .CurrencyID = "VND", .Year = 2036}))
        ' The rollover leaves no 2036 row for 8889, though one was added before it ran.
        Assert.Null(AccBalanceBus.GetItemByKey("8889", "VND", 2036))
    End Sub
End Class
