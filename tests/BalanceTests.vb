''' <summary>
''' Checks opening balances at three levels (account, account with Detail1 object, and with a
''' Detail2 object as well), exchange rates and the GlobalBus totals, checks and balance reports
''' built on them. The constructor empties nine tables and seeds 2025 rows in which 131 holds
''' 1000000 VND and 100 USD worth 2300000, 331 owes 200 USD worth 4800000, plus a 2024 row of 9999
''' for 131. The object-level rows split those same amounts over C01, C02, V01 and the projects P1
''' and P2, so totals at each level can be checked against each other. Later tests add accounts,
''' links and a voucher to see how balances at a date change.
''' </summary>
Public Class BalanceTests
    Public Sub New()
        Database.Empty("ForeignExchange", "AccBalance", "AccDt1Balance", "AccDt1Dt2Balance", "Account", "AccDt1", "AccDt1Dt2",
                       "OtherTrans", "OtherTransDetail")
        ' VND rows carry equal VND and currency amounts; the USD rows imply rates of 23000
        ' (2300000 / 100) for 131 and 24000 (4800000 / 200) for 331, the rates the average-rate
        ' test expects.
        AccBalanceBus.AddNew(New AccBalanceEntity With {.AccountID = "131", .CurrencyID = "VND", .Year = 2025, .OpenDebitVND = 1000000, .OpenDebitCurrency = 1000000})
        AccBalanceBus.AddNew(New AccBalanceEntity With {.AccountID = "131", .CurrencyID = "USD", .Year = 2025, .OpenDebitVND = 2300000, .OpenDebitCurrency = 100})
        AccBalanceBus.AddNew(New AccBalanceEntity With {.AccountID = "331", .CurrencyID = "USD", .Year = 2025, .OpenCreditVND = 4800000, .OpenCreditCurrency = 200})
        ' A 2024 row kept apart from 2025, so the year filter in the sums can be seen working.
        AccBalanceBus.AddNew(New AccBalanceEntity With {.AccountID = "131", .CurrencyID = "VND", .Year = 2024, .OpenDebitVND = 9999, .OpenDebitCurrency = 9999})
        ' C01's 100 USD and C02's 1000000 VND together match account 131's 2025 rows, and V01
        ' matches 331's credit.
        AccDt1BalanceBus.AddNew(New AccDt1BalanceEntity With {.AccountID = "131", .Detail1ID = "C01", .CurrencyID = "USD", .Year = 2025, .OpenDebitVND = 2300000, .OpenDebitCurrency = 100})
        AccDt1BalanceBus.AddNew(New AccDt1BalanceEntity With {.AccountID = "131", .Detail1ID = "C02", .CurrencyID = "VND", .Year = 2025, .OpenDebitVND = 1000000, .OpenDebitCurrency = 1000000})
        AccDt1BalanceBus.AddNew(New AccDt1BalanceEntity With {.AccountID = "331", .Detail1ID = "V01", .CurrencyID = "USD", .Year = 2025, .OpenCreditVND = 4800000, .OpenCreditCurrency = 200})
        ' C01's 100 USD is split 50 and 50 between projects P1 and P2.
        AccDt1Dt2BalanceBus.AddNew(New AccDt1Dt2BalanceEntity With {.AccountID = "131", .Detail1ID = "C01", .Detail2ID = "P1", .CurrencyID = "USD", .Year = 2025, .OpenDebitVND = 1150000, .OpenDebitCurrency = 50})
        AccDt1Dt2BalanceBus.AddNew(New AccDt1Dt2BalanceEntity With {.AccountID = "131", .Detail1ID = "C01", .Detail2ID = "P2", .CurrencyID = "USD", .Year = 2025, .OpenDebitVND = 1150000, .OpenDebitCurrency = 50})
    End Sub

    <Fact>
    Public Sub ExchangeRatesByCurrencyMonthAndYear()
        ForeignExchangeBus.AddNew(New ForeignExchangeEntity With {.CurrencyID = "USD", .Year = 2025, .Month = 1, .Rate = 23000})
        ForeignExchangeBus.AddNew(New ForeignExchangeEntity With {.CurrencyID = "USD", .Year = 2025, .Month = 2, .Rate = 23100})
        ' Update replaces February's rate 23100 with 23200.
        ForeignExchangeBus.Update(New ForeignExchangeEntity With {.CurrencyID = "USD", .Year = 2025, .Month = 2, .Rate = 23200})
        ForeignExchangeBus.Save(New ForeignExchangeEntity With {.CurrencyID = "EUR", .Year = 2025, .Month = 1, .Rate = 25000})
        Assert.Equal(23200, ForeignExchangeBus.GetItemByKey("USD", 2025, 2).Rate)
        ' Three rows remain: USD January, USD February and EUR January.
        Assert.Equal(3, ForeignExchangeBus.GetListArr().Count)
        ' The test expects the lowercase usd to find the USD row.
        Assert.True(ForeignExchangeBus.isExist("usd", 2025, 1))
        ForeignExchangeBus.Delete(New ForeignExchangeEntity With {.CurrencyID = "USD", .Year = 2025, .Month = 1})
        Assert.False(ForeignExchangeBus.isExist("USD", 2025, 1))
        Assert.Null(ForeignExchangeBus.GetItemByKey("USD", 2025, 3))
        ' This hash key joins currency, year and month with no separator: EUR, 2025 and 1 give
        ' EUR20251, unlike the tab-joined keys of the balance hashes.
        Assert.Equal(25000, CType(ForeignExchangeBus.GetListHash()("EUR20251"), ForeignExchangeEntity).Rate)
    End Sub

    <Fact>
    Public Sub OpeningBalancesByAccountAndByObject()
        ' The 2024 row changes from 9999 to 8000.
        AccBalanceBus.Update(New AccBalanceEntity With {.AccountID = "131", .CurrencyID = "VND", .Year = 2024, .OpenDebitVND = 8000, .OpenDebitCurrency = 8000})
        AccBalanceBus.Save(New AccBalanceEntity With {.AccountID = "112", .CurrencyID = "VND", .Year = 2025, .OpenDebitVND = 700, .OpenDebitCurrency = 700})
        AccBalanceBus.Delete(New AccBalanceEntity With {.AccountID = "331", .CurrencyID = "USD", .Year = 2025})
        Assert.Equal(8000, AccBalanceBus.GetItemByKey("131", "VND", 2024).OpenDebitVND)
        Assert.Equal(100, AccBalanceBus.GetItemByKey("131", "USD", 2025).OpenDebitCurrency)
        Assert.Null(AccBalanceBus.GetItemByKey("331", "USD", 2025))
        ' Four rows: 131 VND 2025, 131 USD 2025, 131 VND 2024 and the new 112 VND 2025, after 331
        ' was deleted.
        Assert.Equal(4, AccBalanceBus.GetListArr().Count)
        Assert.Equal("AccBalance", AccBalanceBus.GetListTable().TableName)

        ' Save of an existing key overwrites C02's 1000000 with 900000.
        AccDt1BalanceBus.Save(New AccDt1BalanceEntity With {.AccountID = "131", .Detail1ID = "C02", .CurrencyID = "VND", .Year = 2025, .OpenDebitVND = 900000, .OpenDebitCurrency = 900000})
        AccDt1BalanceBus.Delete(New AccDt1BalanceEntity With {.AccountID = "331", .Detail1ID = "V01", .CurrencyID = "USD", .Year = 2025})
        Assert.Equal(900000, AccDt1BalanceBus.GetItemByKey("131", "C02", "VND", 2025).OpenDebitVND)
        ' C01 and C02 remain once V01 is deleted.
        Assert.Equal(2, AccDt1BalanceBus.GetListArr().Count)
        Assert.Equal("AccDt1Balance", AccDt1BalanceBus.GetListTable().TableName)

        ' P2's row changes to 1200000 VND and 52 USD; P1's row is deleted next, leaving one row.
        AccDt1Dt2BalanceBus.Update(New AccDt1Dt2BalanceEntity With {.AccountID = "131", .Detail1ID = "C01", .Detail2ID = "P2", .CurrencyID = "USD", .Year = 2025, .OpenDebitVND = 1200000, .OpenDebitCurrency = 52})
        AccDt1Dt2BalanceBus.Delete(New AccDt1Dt2BalanceEntity With {.AccountID = "131", .Detail1ID = "C01", .Detail2ID = "P1", .CurrencyID = "USD", .Year = 2025})
        Assert.Equal(52, AccDt1Dt2BalanceBus.GetItemByKey("131", "C01", "P2", "USD", 2025).OpenDebitCurrency)
        Assert.Null(AccDt1Dt2BalanceBus.GetItemByKey("131", "C01", "P1", "USD", 2025))
        Assert.Equal(1, AccDt1Dt2BalanceBus.GetListArr().Count)
    End Sub

    <Fact>
    Public Sub BalanceHashesKeepARowPerAccountCurrencyAndYear()
        Dim accounts As Hashtable = AccBalanceBus.GetListHash()
        Assert.Equal(4, accounts.Count)
        ' Keys are tab-joined with the year as text, so 131, VND and 2024 name the 2024 row of
        ' 9999.
        Assert.Equal(9999, CType(accounts("131" & vbTab & "VND" & vbTab & "2024"), AccBalanceEntity).OpenDebitVND)
        Assert.True(AccDt1BalanceBus.GetListHash().ContainsKey("131" & vbTab & "C02" & vbTab & "VND" & vbTab & "2025"))
        Assert.Equal(2, AccDt1Dt2BalanceBus.GetListHash().Count)
    End Sub

    <Fact>
    Public Sub OpeningSumsPerYearAndCurrency()
        Dim account As New AccBalanceEntity With {.AccountID = "131", .CurrencyID = "USD", .Year = 2025}
        ' 3300000 is 1000000 from the VND row plus 2300000 from the USD row, so this sum is
        ' expected over the account's 2025 rows in both currencies, while the currency amount,
        ' 100, comes only from the USD row.
        Assert.Equal(3300000, AccBalanceBus.GetOpenDebitVND(account))
        Assert.Equal(100, AccBalanceBus.GetOpenDebitCurrency(account))
        ' 2300000 is only the USD row's VND amount, unlike GetOpenDebitVND above.
        Assert.Equal(2300000, AccBalanceBus.GetSumOpenDebit(account))
        Assert.Equal(0, AccBalanceBus.GetSumOpenCredit(account))
        Dim vendor As New AccBalanceEntity With {.AccountID = "331", .CurrencyID = "USD", .Year = 2025}
        ' 331 holds only credits: 4800000 VND and 200 USD.
        Assert.Equal(4800000, AccBalanceBus.GetOpenCreditVND(vendor))
        Assert.Equal(200, AccBalanceBus.GetOpenCreditCurrency(vendor))

        Dim customer As New AccDt1BalanceEntity With {.AccountID = "131", .Detail1ID = "C02", .CurrencyID = "VND", .Year = 2025}
        Assert.Equal(1000000, AccDt1BalanceBus.GetOpenDebitVND(customer))
        ' C02 has only a debit, so its credit is 0.
        Assert.Equal(0, AccDt1BalanceBus.GetOpenCreditCurrency(customer))
        Dim project As New AccDt1Dt2BalanceEntity With {.AccountID = "131", .Detail1ID = "C01", .Detail2ID = "P1", .CurrencyID = "USD", .Year = 2025}
        Assert.Equal(1150000, AccDt1Dt2BalanceBus.GetOpenDebitVND(project))
        Assert.Equal(50, AccDt1Dt2BalanceBus.GetOpenDebitCurrency(project))

        ' All 2025 opening debits in VND: 1000000 + 2300000 = 3300000; the 2024 row is left out.
        Assert.Equal(3300000, GlobalBus.getSumAllOpenDebit(2025))
        Assert.Equal(4800000, GlobalBus.getSumAllOpenCredit(2025))
        ' 2024 holds only the 9999 row.
        Assert.Equal(9999, GlobalBus.getSumAllOpenDebit(2024))
        Assert.Equal(100, GlobalBus.getSumAllOpenDebitCurrency("USD", 2025))
        Assert.Equal(200, GlobalBus.getSumAllOpenCreditCurrency("USD", 2025))
        ' No VND credit exists in 2025, so the sum is 0 rather than Nothing.
        Assert.Equal(0, GlobalBus.getSumAllOpenCreditCurrency("VND", 2025))
    End Sub

    <Fact>
    Public Sub IsValidEntryWantsTheObjectsTheAccountKeeps()
        ' Account 511 keeps no objects; 131 keeps C01 and C02, and C01 further keeps project P1.
        AccountBus.AddNew(New AccountEntity With {.ID = "131", .Name = "Receivable"})
        AccountBus.AddNew(New AccountEntity With {.ID = "511", .Name = "Revenue"})
        AccDt1Bus.AddNew(New AccDt1Entity With {.AccountID = "131", .Detail1ID = "C01"})
        AccDt1Bus.AddNew(New AccDt1Entity With {.AccountID = "131", .Detail1ID = "C02"})
        AccDt1Dt2Bus.AddNew(New AccDt1Dt2Entity With {.AccountID = "131", .Detail1ID = "C01", .Detail2ID = "P1"})
        Assert.True(GlobalBus.isValidEntry("511", Nothing, Nothing))
        ' Empty strings are expected to behave like Nothing.
        Assert.True(GlobalBus.isValidEntry("511", "", ""))
        ' 511 keeps no objects, so naming one makes the entry invalid.
        Assert.False(GlobalBus.isValidEntry("511", "C01", Nothing))
        ' 131 keeps objects, so an entry without one is invalid.
        Assert.False(GlobalBus.isValidEntry("131", Nothing, Nothing))
        ' C09 is not linked to 131.
        Assert.False(GlobalBus.isValidEntry("131", "C09", Nothing))
        Assert.True(GlobalBus.isValidEntry("131", "C02", Nothing))
        ' C01 keeps P1, so it needs a Detail2 object, while C02 above, with none, does not.
        Assert.False(GlobalBus.isValidEntry("131", "C01", Nothing))
        Assert.True(GlobalBus.isValidEntry("131", "C01", "P1"))
        ' An account missing from the Account table fails.
        Assert.False(GlobalBus.isValidEntry("999", Nothing, Nothing))
    End Sub

    <Fact>
    Public Sub IsExistOpenBalanceByAccountOrObject()
        ' 131 has account-level opening rows, so no object is needed.
        Assert.True(GlobalBus.IsExistOpenBalance("131", Nothing))
        Assert.True(GlobalBus.IsExistOpenBalance("331", "V01"))
        ' 331's opening object row is V01, not C01.
        Assert.False(GlobalBus.IsExistOpenBalance("331", "C01"))
        ' 112 has no opening rows in this fixture.
        Assert.False(GlobalBus.IsExistOpenBalance("112", ""))
    End Sub

    <Fact>
    Public Sub BalanceObjectAtADate()
        ' The balance is text with two decimals; 3300000 is both 2025 rows of 131 in VND.
        Assert.Equal("3300000.00", GlobalBus.getBalanceObjectByString("131", Nothing, Nothing, Nothing, #6/30/2025#))
        ' A 2024 date reads the 2024 opening, 9999.
        Assert.Equal("9999.00", GlobalBus.getBalanceObjectByString("131", Nothing, Nothing, Nothing, #6/30/2024#))
        Assert.Equal("2300000.00", GlobalBus.getBalanceObjectByString("131", "C01", Nothing, Nothing, #6/30/2025#))
        ' In USD, C01 opens at 100, and the last two arguments are expected to add 60 and take off
        ' 10: 100 + 60 - 10 = 150.
        Assert.Equal("150.00", GlobalBus.getBalanceObjectByString("131", "C01", Nothing, "USD", #6/30/2025#, 60, 10))
        Assert.Equal("50.00", GlobalBus.getBalanceObjectByString("131", "C01", "P2", "USD", #6/30/2025#))
        ' A credit balance comes out negative, and it already holds on January 1.
        Assert.Equal("-4800000.00", GlobalBus.getBalanceObjectByString("331", "V01", Nothing, Nothing, #1/1/2025#))
        ' The fixture has no 2026 opening rows, so the result is 0.00.
        Assert.Equal("0.00", GlobalBus.getBalanceObjectByString("131", "C01", Nothing, Nothing, #6/30/2026#))
    End Sub

    <Fact>
    Public Sub BalanceAtADateTakesTheActiveVoucherPostings()
        ' The voucher is dated March 10, 2025, so dates before and after it show its effect.
        OtherTransBus.AddNew(New OtherTransEntity With {.ID = "X1", .TransTypeID = 9, .Number = "0001/0325", .[Date] = #3/10/2025#})
        OtherTransDetailBus.AddNew(New OtherTransDetailEntity With {.ID = "X1a", .OtherTransID = "X1", .CurrencyID = "USD", .Amount = 20,
                                   .ConvertedAmount = 460000, .DebitAccount = "131", .DebitDetail1 = "C01", .CreditAccount = "511",
                                   .TaxAccount = "1331", .TaxAmount = 2, .TaxConvertedAmount = 46000})
        ' 2300000 + 460000 converted = 2760000.
        Assert.Equal("2760000.00", GlobalBus.getBalanceObjectByString("131", "C01", Nothing, Nothing, #6/30/2025#))
        ' In USD at the voucher's own date: 100 + 20 = 120, so postings on the given day count.
        Assert.Equal("120.00", GlobalBus.getBalanceObjectByString("131", "C01", Nothing, "USD", #3/10/2025#))
        ' The day before the voucher only the opening 2300000 shows.
        Assert.Equal("2300000.00", GlobalBus.getBalanceObjectByString("131", "C01", Nothing, Nothing, #3/9/2025#))
        ' 511 is credited 460000 + 46000 = 506000, shown negative, so the tax amount is expected
        ' on 511's credit while 1331 takes the debit.
        Assert.Equal("-506000.00", GlobalBus.getBalanceObjectByString("511", Nothing, Nothing, Nothing, #6/30/2025#))
        Assert.Equal("46000.00", GlobalBus.getBalanceObjectByString("1331", Nothing, Nothing, Nothing, #6/30/2025#))
        ' With status 0 the voucher's postings drop out and C01 returns to its opening 2300000.
        OtherTransBus.UpdateStatus("X1", 0)
        Assert.Equal("2300000.00", GlobalBus.getBalanceObjectByString("131", "C01", Nothing, Nothing, #6/30/2025#))
    End Sub

    <Fact>
    Public Sub AverageRateAndObjectBalanceTable()
        ' 23000 = 2300000 / 100 for C01's USD opening.
        Assert.Equal(23000, GlobalBus.GetAvgExchangeRate("131", "C01", Nothing, "USD", #1/1/2025#, #6/30/2025#))
        ' 24000 = 4800000 / 200 for V01.
        Assert.Equal(24000, GlobalBus.GetAvgExchangeRate("331", "V01", Nothing, "USD", #1/1/2025#, #6/30/2025#))
        ' C02 holds no USD, so the rate is 0.
        Assert.Equal(0, GlobalBus.GetAvgExchangeRate("131", "C02", Nothing, "USD", #1/1/2025#, #6/30/2025#))

        Dim table As DataTable = GlobalBus.GetTableBalanceObject("USD", #1/1/2025#, #12/31/2025#)
        ' C02 holds only VND, so the USD table has just C01 and V01.
        Assert.Equal(2, table.Rows.Count)
        Assert.Equal("C01", table.Rows(0)("Detail1ID"))
        ' With no movement in the period, C01 closes at its opening 100.
        Assert.Equal(100, CDbl(table.Rows(0)("CloseDebit")))
        Assert.Equal("V01", table.Rows(1)("Detail1ID"))
        Assert.Equal(200, CDbl(table.Rows(1)("OpenCredit")))
        ' V01 holds only a credit, so its closing debit is 0.
        Assert.Equal(0, CDbl(table.Rows(1)("CloseDebit")))
    End Sub
End Class
