''' <summary>
''' Statement, tax, asset, tool, deferred expense and payroll reports, all in 2031, a year no other
''' test class uses. Cash (1111) opens 2031 at 1000; January takes revenue 500 in cash, February
''' revenue 300 in cash and an expense of 200 paid in cash.
''' </summary>
Public Class ReportStatementTests
    ''' <summary>
    ''' xUnit creates a new instance for every test, so this runs before each one and each test
    ''' starts from the same three vouchers and opening balance.
    ''' </summary>
    Public Sub New()
        Database.Empty("BalanceSheet", "BalanceSheetAccount", "IncomeStatement", "IncomeStatementAccount", "CashFlowStatement",
                       "FinancialInterpretation", "FinancialInterpretation_balance", "CompanyIncomeTax", "CompanyIncomeTax_balance",
                       "TaxDeclareReport", "TaxDeclareReport_balance", "AccBalance", "OtherTrans", "OtherTransDetail",
                       "FixedAsset", "FALiquidation", "FACostAdjustment", "FA_depEntries", "Tool", "Tool_balance", "ToolEntries",
                       "DE_balance", "DE_depEntries", "Employee", "Section", "Payroll", "PayVacation", "TetBonus")
        ' Cash opens 2031 at 1000. With S1 it stands at 1500 on 1 February, and after S2 and P1 at
        ' 1600 on 28 February.
        AccBalanceBus.AddNew(New AccBalanceEntity With {.AccountID = "1111", .CurrencyID = "VND", .Year = 2031, .OpenDebitVND = 1000, .OpenDebitCurrency = 1000})
        Voucher("S1", #1/20/2031#, 500, "1111", "5111")
        Voucher("S2", #2/10/2031#, 300, "1111", "5111")
        Voucher("P1", #2/15/2031#, 200, "6427", "1111")
    End Sub

    ''' <summary>
    ''' A simpler voucher than the debt tests use: always VND, the converted amount equal to the
    ''' amount, and no objects.
    ''' </summary>
    Private Shared Sub Voucher(ByVal id As String, ByVal day As Date, ByVal amount As Double, ByVal debit As String, ByVal credit As String)
        OtherTransBus.AddNew(New OtherTransEntity With {.ID = id, .TransTypeID = 1, .Number = id, .[Date] = day})
        OtherTransDetailBus.AddNew(New OtherTransDetailEntity With {.ID = id & "a", .OtherTransID = id, .CurrencyID = "VND",
                                   .Amount = amount, .ConvertedAmount = amount, .DebitAccount = debit, .CreditAccount = credit})
    End Sub

    ' "key=value" for each row, from the key column and the value column.
    Private Shared Function Figures(ByVal table As DataTable, ByVal value As String, Optional ByVal key As String = "ID") As String
        ' Rows are joined in table order, so the assertions also fix the order of report lines.
        ' CStr and CDbl fail on a DBNull cell.
        Return String.Join(" ", table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(key)) & "=" & CDbl(r(value))))
    End Function

    <Fact>
    Public Sub BalanceSheetLinesTakeTheBalancesOfTheirAccountsAtTheStartAndEndOfThePeriod()
        BalanceSheetBus.AddNew(New BalanceSheetEntity With {.ID = 1, .Name = "Cash"})
        BalanceSheetBus.AddNew(New BalanceSheetEntity With {.ID = 2, .Name = "Retained earnings"})
        Database.Execute("INSERT INTO BalanceSheetAccount (ID, AccountID, Sign) VALUES (1, '11', 1), (2, '511', -1), (2, '642', -1)")
        Dim table As DataTable = ReportBus.TableRpt_BalanceSheet(#2/1/2031#, #2/28/2031#, "en")
        Assert.Equal("1=1500 2=500", Figures(table, "OpeningAmount"))
        Assert.Equal("1=1600 2=600", Figures(table, "ClosingAmount"))
        ' A renumbered line keeps its accounts.
        BalanceSheetBus.UpdateID(1, 3)
        Assert.Equal("2=600 3=1600", Figures(ReportBus.TableRpt_BalanceSheet(#2/1/2031#, #2/28/2031#, "en"), "ClosingAmount"))
    End Sub

    <Fact>
    Public Sub IncomeAndCashFlowStatementsTakeThePeriodsTurnoverAndThatOfThePeriodOfTheSameGrainBefore()
        IncomeStatementBus.AddNew(New IncomeStatementEntity With {.ID = 1, .Name = "Revenue"})
        IncomeStatementBus.AddNew(New IncomeStatementEntity With {.ID = 2, .Name = "Expenses"})
        ' The revenue line leaves the debit side NULL and the expense line leaves the credit side
        ' empty. The assertions expect both to mean any account on that side, giving February's
        ' 300 and 200.
        Database.Execute("INSERT INTO IncomeStatementAccount (ID, DebitAccountID, CreditAccountID, Sign) VALUES (1, NULL, '511', 1), (2, '642', '', 1)")
        ' A flow row needs both sides to match: sales received in cash (S2, 300) and expenses paid
        ' from cash (P1, 200), the latter with sign -1.
        Database.Execute("INSERT INTO CashFlowStatement (ID, Name, DebitAccountID, CreditAccountID, Sign) VALUES " &
                         "(1, 'Receipts from sales', '11', '511', 1), (2, 'Expenses paid', '642', '11', -1)")
        Dim month As DataTable = ReportBus.TableRpt_IncomeStatement_Month(#2/1/2031#, #2/28/2031#, "en")
        Assert.Equal("1=300 2=200", Figures(month, "Amount"))
        ' For a month the previous period is the month before, January, which had 500 of revenue
        ' and no expense.
        Assert.Equal("1=500 2=0", Figures(month, "PreviousAmount"))
        Assert.Equal("1=0 2=0", Figures(ReportBus.TableRpt_IncomeStatement_Quarter(#4/1/2031#, #6/30/2031#, "en"), "Amount"))
        ' For the second quarter the previous period is the first quarter: 500 + 300 of revenue
        ' and 200 of expense.
        Assert.Equal("1=800 2=200", Figures(ReportBus.TableRpt_IncomeStatement_Quarter(#4/1/2031#, #6/30/2031#, "en"), "PreviousAmount"))
        Assert.Equal("1=800 2=200", Figures(ReportBus.TableRpt_IncomeStatement_Year(#1/1/2032#, #12/31/2032#, "en"), "PreviousAmount"))
        Assert.Equal("1=300 2=-200", Figures(ReportBus.TableRpt_CashFlowStatement_Month(#2/1/2031#, #2/28/2031#, "en"), "Amount"))
        ' For a quarter from May to July the previous period is February to April, not a calendar
        ' quarter, so it holds S2 and P1 (300 and -200) but not January's S1.
        Assert.Equal("1=300 2=-200", Figures(ReportBus.TableRpt_CashFlowStatement_Quarter(#5/1/2031#, #7/31/2031#, "en"), "PreviousAmount"))
        ' The previous period of 2032 is all of 2031: 800 received and 200 paid.
        Assert.Equal("1=800 2=-200", Figures(ReportBus.TableRpt_CashFlowStatement_Year(#1/1/2032#, #12/31/2032#, "en"), "PreviousAmount"))
        IncomeStatementBus.UpdateID(1, 3)
        Assert.Equal("2=200 3=300", Figures(ReportBus.TableRpt_IncomeStatement_Month(#2/1/2031#, #2/28/2031#, "en"), "Amount"))
    End Sub

    <Fact>
    Public Sub AVoucherOnTheLastDayWithATimeOfDayCountsInItsPeriod()
        IncomeStatementBus.AddNew(New IncomeStatementEntity With {.ID = 1, .Name = "Revenue"})
        Database.Execute("INSERT INTO IncomeStatementAccount (ID, DebitAccountID, CreditAccountID, Sign) VALUES (1, NULL, '511', 1)")
        Database.Execute("INSERT INTO CashFlowStatement (ID, Name, DebitAccountID, CreditAccountID, Sign) VALUES (1, 'Receipts from sales', '11', '511', 1)")
        ' S3 falls on the period's last day with a time of day, which must still fall inside a
        ' period ending 28 February.
        Voucher("S3", #2/28/2031 10:30:00 AM#, 100, "1111", "5111")
        ' A second line on the same voucher S3 is a sale on credit to K9, not paid in cash.
        OtherTransDetailBus.AddNew(New OtherTransDetailEntity With {.ID = "S3b", .OtherTransID = "S3", .CurrencyID = "VND", .Amount = 50,
                                   .ConvertedAmount = 50, .DebitAccount = "131", .DebitDetail1 = "K9", .CreditAccount = "5111"})
        ' Revenue is 300 + 100 + 50 = 450, counting both S3 lines.
        Assert.Equal("1=450", Figures(ReportBus.TableRpt_IncomeStatement_Month(#2/1/2031#, #2/28/2031#, "en"), "Amount"))
        ' Cash flow is 300 + 100 = 400, because the 50 for K9 does not touch cash.
        Assert.Equal("1=400", Figures(ReportBus.TableRpt_CashFlowStatement_Month(#2/1/2031#, #2/28/2031#, "en"), "Amount"))
        ' The object balance table also includes the K9 line dated on the last day.
        Assert.Equal(50, CDbl(GlobalBus.GetTableBalanceObject("VND", #2/1/2031#, #2/28/2031#).Select("Detail1ID = 'K9'")(0)("Debit")))
    End Sub

    <Fact>
    Public Sub NotesAndTaxDeclarationsShowTheAmountsOfTheirYearOrMonth()
        FinancialInterpretationBus.AddNew(New FinancialInterpretationEntity With {.ID = 1, .GroupID = 1, .Name = "Cash"})
        FinancialInterpretationBus.AddNew(New FinancialInterpretationEntity With {.ID = 2, .GroupID = 1, .Name = "Bank"})
        FinancialInterpretation_balanceBus.AddNew(New FinancialInterpretation_balanceEntity With {.ID = 1, .Year = 2031, .Amount = 10})
        FinancialInterpretation_balanceBus.AddNew(New FinancialInterpretation_balanceEntity With {.ID = 1, .Year = 2030, .Amount = 7})
        CompanyIncomeTaxBus.AddNew(New CompanyIncomeTaxEntity With {.ID = 1, .Name = "Revenue"})
        CompanyIncomeTaxBus.AddNew(New CompanyIncomeTaxEntity With {.ID = 2, .Name = "Tax"})
        CompanyIncomeTax_balanceBus.AddNew(New CompanyIncomeTax_balanceEntity With {.ID = 1, .Year = 2031, .Amount = 500})
        CompanyIncomeTax_balanceBus.AddNew(New CompanyIncomeTax_balanceEntity With {.ID = 2, .Year = 2030, .Amount = 90})
        TaxDeclareReportBus.AddNew(New TaxDeclareReportEntity With {.ID = 1, .Name = "Input VAT"})
        TaxDeclareReport_balanceBus.AddNew(New TaxDeclareReport_balanceEntity With {.ID = 1, .Month = 2, .Year = 2031, .Amount = 150})
        TaxDeclareReport_balanceBus.AddNew(New TaxDeclareReport_balanceEntity With {.ID = 1, .Month = 1, .Year = 2031, .Amount = 100})
        ' Amount comes from the report year and PreviousAmount from the year before, 10 and 7
        ' here. A line with no balance row shows 0.
        Dim notes As DataTable = ReportBus.TableRpt_FinancialInterpretation_Year(2031)
        Assert.Equal("1=10 2=0", Figures(notes, "Amount"))
        Assert.Equal("1=7 2=0", Figures(notes, "PreviousAmount"))
        Assert.Equal("1=500 2=0", Figures(ReportBus.TableRpt_CompanyIncomeTax(2031), "Amount"))
        ' Only the row for month 2 counts, so 150 and not the January 100.
        Assert.Equal("1=150", Figures(ReportBus.TableRpt_TaxDeclareReport(2, 2031), "Amount"))
    End Sub

    <Fact>
    Public Sub FixedAssetReportsTakeTheDepreciationOfTheirPeriod()
        ' FA1 depreciates 100 a month from January 2031 for a year, FA2 100 a month from April.
        FixedAssetBus.AddNew(New FixedAssetEntity With {.ID = "FA1", .Name = "Van", .OrgCost = 1200, .UsedDate = #1/10/2031#, .LifeMonths = 12})
        ' FA2 comes into use in April at 2400 / 24 = 100 a month.
        FixedAssetBus.AddNew(New FixedAssetEntity With {.ID = "FA2", .Name = "Press", .OrgCost = 2400, .UsedDate = #4/1/2031#, .LifeMonths = 24})
        ' FA1 was put in use on 10 January, yet January counts as a full month. March's charge is
        ' 100 and the remaining value is 1200 - 3 × 100 = 900. FA2, not yet in use, is absent.
        Dim march As DataTable = ReportBus.TableRpt_FADepreciation(#3/31/2031#)
        Assert.Equal("FA1=100", Figures(march, "DepValue"))
        Assert.Equal("FA1=900", Figures(march, "RemainValue"))
        Assert.Equal("FA1=100 FA2=100", Figures(ReportBus.TableRpt_FAMonthly(5, 2031), "DepValue"))
        Dim quarter As DataTable = ReportBus.TableRpt_FAQuarterly(2, 2031)
        Assert.Equal("FA1=300 FA2=300", Figures(quarter, "DepValue"))
        ' Opening depreciation is what came before the quarter: FA1's three months from January to
        ' March, and nothing for FA2.
        Assert.Equal("FA1=300 FA2=0", Figures(quarter, "OpeningDep"))
        ' Over 2031 FA1 depreciates its full 12 months (1200), FA2 nine months from April (900).
        Assert.Equal("FA1=1200 FA2=900", Figures(ReportBus.TableRpt_FAYearly(2031), "DepValue"))
        Assert.Equal("FA2=900", Figures(ReportBus.TableRpt_FACard_Some(2032, "FA2"), "OpeningDep"))
        ' By 2032 FA1 is fully depreciated (0), while FA2 takes 12 × 100 = 1200.
        Assert.Equal("FA1=0 FA2=1200", Figures(ReportBus.TableRpt_FACard_All(2032), "DepValue"))
    End Sub

    <Fact>
    Public Sub ToolAndDeferredExpenseReportsTakeWhatTheirEntriesApportion()
        ' T1 spreads 600 over 12 months, 50 a month. T2 starts in June, so it is not yet in the
        ' report of 31 May.
        ToolBus.AddNew(New ToolEntity With {.ID = "T1", .Name = "Drill", .StartDate = #1/1/2031#, .Amount = 600, .Months = 12})
        ToolBus.AddNew(New ToolEntity With {.ID = "T2", .Name = "Saw", .StartDate = #6/1/2031#, .Amount = 60, .Months = 2})
        ToolEntriesBus.AddNew(New ToolEntriesEntity With {.ID = "T1", .Month = 4, .Year = 2031, .DebitAccountID = "6273", .ConvertedAmount = 50, .Amount = 50})
        ToolEntriesBus.AddNew(New ToolEntriesEntity With {.ID = "T1", .Month = 5, .Year = 2031, .DebitAccountID = "6273", .ConvertedAmount = 50, .Amount = 50})
        FA_depEntriesBus.AddNew(New FA_depEntriesEntity With {.ID = "1", .Month = 5, .Year = 2031, .DebitAccountID = "6273", .CreditAccountID = "214", .ConvertedAmount = 200})
        DE_balanceBus.AddNew(New DE_balanceEntity With {.DEID = "D1", .Year = 2031, .Name = "Rent", .Amount = 1200, .CreditAccountID = "242"})
        ' D1, on 242, is the long-term expense and D2, on 142, the short-term one. D2 starts the
        ' year with 100 already apportioned.
        DE_balanceBus.AddNew(New DE_balanceEntity With {.DEID = "D2", .Year = 2031, .Name = "Repairs", .Amount = 600, .ProgAppValue = 100, .CreditAccountID = "142"})
        For Each e As Object() In {New Object() {"D1", 5, "242", 100}, New Object() {"D1", 6, "242", 100},
                                   New Object() {"D2", 6, "142", 50}, New Object() {"D2", 9, "142", 50}}
            DE_depEntriesBus.AddNew(New DE_depEntriesEntity With {.ID = e(0), .Month = e(1), .Year = 2031, .DebitAccountID = "6418",
                                    .CreditAccountID = e(2), .Amount = e(3), .ConvertedAmount = e(3)})
        Next
        Dim tools As DataTable = ReportBus.TableRpt_ToolApportion(#5/31/2031#)
        Assert.Equal("T1=50", Figures(tools, "AppValue"))
        ' The remaining value is the amount less both entries so far: 600 - 50 (April) - 50 (May)
        ' = 500.
        Assert.Equal("T1=500", Figures(tools, "RemainValue"))
        Assert.Equal("D1=100 D2=50", Figures(ReportBus.TableRpt_DEApportion(#6/30/2031#), "AppValue", "DEID"))
        Dim longMonth As DataTable = ReportBus.TableRpt_LongTermDE_Month(6, 2031)
        ' OpeningValue is what was apportioned before June (May's 100), and the remaining value is
        ' 1200 - 100 - 100 = 1000.
        Assert.Equal("D1=100", Figures(longMonth, "OpeningValue", "DEID"))
        Assert.Equal("D1=1000", Figures(longMonth, "RemainValue", "DEID"))
        Assert.Equal("D1=200", Figures(ReportBus.TableRpt_LongTermDE_Quarter(2, 2031), "AppValue", "DEID"))
        ' D2's opening for the third quarter is the 100 it started with plus June's 50, which is
        ' 150.
        Assert.Equal("D2=150", Figures(ReportBus.TableRpt_ShortTermDE_Quarter(3, 2031), "OpeningValue", "DEID"))
        ' The year's apportionment counts only the 2031 entries (50 + 50), not the 100 it started
        ' with.
        Assert.Equal("D2=100", Figures(ReportBus.TableRpt_ShortTermDE_Year(2031), "AppValue", "DEID"))
        Assert.Equal("D2=50", Figures(ReportBus.TableRpt_ShortTermDE_Month(9, 2031), "AppValue", "DEID"))
        Assert.Equal("D1=200", Figures(ReportBus.TableRpt_LongTermDE_Year(2031), "AppValue", "DEID"))
        ' An expense with no entries yet is in the report of its own account.
        DE_balanceBus.AddNew(New DE_balanceEntity With {.DEID = "D3", .Year = 2031, .Name = "Licence", .Amount = 300, .CreditAccountID = "242"})
        ' D3 has no entries, so its whole 300 remains.
        Assert.Equal("D1=1000 D3=300", Figures(ReportBus.TableRpt_LongTermDE_Month(6, 2031), "RemainValue", "DEID"))
        Dim may As DataTable = ReportBus.TableRpt_GeneralOfDEApportion_FADepreciation(5, 2031)
        Assert.Equal("6273=200 6418=0", Figures(may, "FADepreciation", "DebitAccountID"))
        ' For May, 6273 totals 200 of depreciation plus 50 of tool apportionment (250), and 6418
        ' has D1's 100.
        Assert.Equal("6273=250 6418=100", Figures(may, "Total", "DebitAccountID"))
        ' The second quarter adds April's tool 50 to 6273 (300) and June's 100 + 50 to 6418 (250).
        Assert.Equal("6273=300 6418=250", Figures(ReportBus.TableRpt_GeneralOfDEApportion_FADepreciation_Quarter(2, 2031), "Total", "DebitAccountID"))
        ' The year adds September's 50 for D2, bringing 6418 to 100 + 100 + 50 + 50 = 300.
        Assert.Equal("6273=300 6418=300", Figures(ReportBus.TableRpt_GeneralOfDEApportion_FADepreciation_Year(2031), "Total", "DebitAccountID"))
    End Sub

    <Fact>
    Public Sub PayrollReportsTakeTheRowsOfTheirMonthOrYearAndSalaryType()
        Database.Execute("INSERT INTO Employee (ID, Name, SectionID, SalaryTypeID) VALUES ('E1', 'An', 'S1', 1), ('E2', 'Binh', 'S1', 1), ('E3', 'Chi', 'S2', 2)")
        PayrollBus.AddNew(New PayrollEntity With {.EmployeeID = "E1", .Month = 3, .Year = 2031, .SalaryTypeID = 1, .Amount = 100})
        PayrollBus.AddNew(New PayrollEntity With {.EmployeeID = "E2", .Month = 3, .Year = 2031, .SalaryTypeID = 1, .Amount = 200})
        PayrollBus.AddNew(New PayrollEntity With {.EmployeeID = "E1", .Month = 4, .Year = 2031, .SalaryTypeID = 1, .Amount = 400})
        PayrollBus.AddNew(New PayrollEntity With {.EmployeeID = "E3", .Month = 3, .Year = 2031, .SalaryTypeID = 2, .Amount = 800})
        PayVacationBus.AddNew(New PayVacationEntity With {.EmployeeID = "E1", .Year = 2031, .SalaryTypeID = 1, .Amount = 10})
        PayVacationBus.AddNew(New PayVacationEntity With {.EmployeeID = "E3", .Year = 2031, .SalaryTypeID = 2, .Amount = 20})
        TetBonusBus.AddNew(New TetBonusEntity With {.EmployeeID = "E2", .Year = 2031, .SalaryTypeID = 1, .Amount = 30})
        TetBonusBus.AddNew(New TetBonusEntity With {.EmployeeID = "E2", .Year = 2030, .SalaryTypeID = 1, .Amount = 40})
        ' March with salary type 1 keeps only E1's 100 and E2's 200. E1's April row and E3's
        ' type-2 row are left out.
        Assert.Equal("E1=100 E2=200", Figures(ReportBus.TableRpt_Payroll(3, 2031, 1, "u1"), "Amount", "EmployeeID"))
        Assert.Equal("E1=10", Figures(ReportBus.TableRpt_PayVacation(2031, 1), "Amount", "EmployeeID"))
        ' Only the 2031 bonus is taken; E2's 2030 row is left out.
        Assert.Equal("E2=30", Figures(ReportBus.TableRpt_TetBonus(2031, 1), "Amount", "EmployeeID"))
    End Sub
End Class
