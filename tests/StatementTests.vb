''' <summary>
''' Checks the buses for balance-sheet lines, income-statement lines, note lines and note figures
''' against rows reseeded before each test. Statement lines are keyed by an integer ID that UpdateID
''' renumbers. Note lines carry a GroupID and IsHeader and IsCommonInfo flags that the list methods
''' filter on. Note figures are keyed by ID and Year together and attach to the note line with the
''' same ID. Each test mixes Update, Save of a new key and Delete before reading back.
''' </summary>
Public Class StatementTests
    Public Sub New()
        Database.Empty("BalanceSheet", "IncomeStatement", "FinancialInterpretation", "FinancialInterpretation_balance")
        BalanceSheetBus.AddNew(New BalanceSheetEntity With {.ID = 1, .Name = "Current assets"})
        BalanceSheetBus.AddNew(New BalanceSheetEntity With {.ID = 2, .Name = "Cash"})
        IncomeStatementBus.AddNew(New IncomeStatementEntity With {.ID = 1, .Name = "Revenue"})
        IncomeStatementBus.AddNew(New IncomeStatementEntity With {.ID = 2, .Name = "Cost of sales"})
        FinancialInterpretationBus.AddNew(New FinancialInterpretationEntity With {.ID = 1, .GroupID = 1, .Name = "Company", .IsHeader = True, .IsCommonInfo = True})
        FinancialInterpretationBus.AddNew(New FinancialInterpretationEntity With {.ID = 2, .GroupID = 1, .Name = "Ownership", .IsCommonInfo = True})
        FinancialInterpretationBus.AddNew(New FinancialInterpretationEntity With {.ID = 3, .GroupID = 2, .Name = "Cash", .IsHeader = True})
        FinancialInterpretationBus.AddNew(New FinancialInterpretationEntity With {.ID = 4, .GroupID = 2, .Name = "Cash on hand"})
        FinancialInterpretationBus.AddNew(New FinancialInterpretationEntity With {.ID = 5, .GroupID = 2, .Name = "Cash in bank"})
        ' Figures attach to note lines by ID; ID 2 gives the common-info line its text, and IDs 4
        ' and 5 give amounts.
        FinancialInterpretation_balanceBus.AddNew(New FinancialInterpretation_balanceEntity With {.ID = 2, .Year = 2026, .Content = "Joint stock"})
        FinancialInterpretation_balanceBus.AddNew(New FinancialInterpretation_balanceEntity With {.ID = 4, .Year = 2026, .Amount = 10})
        FinancialInterpretation_balanceBus.AddNew(New FinancialInterpretation_balanceEntity With {.ID = 5, .Year = 2026, .Amount = 30})
        ' ID 4 appears again for 2025, so two figure rows may share an ID as long as their years
        ' differ.
        FinancialInterpretation_balanceBus.AddNew(New FinancialInterpretation_balanceEntity With {.ID = 4, .Year = 2025, .Amount = 7})
    End Sub

    ''' <summary>
    ''' Reads the ID column of every row in the table's own order.
    ''' </summary>
    Private Shared Function IDs(ByVal table As DataTable) As Integer()
        Return table.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("ID"))).ToArray()
    End Function

    <Fact>
    Public Sub BalanceSheetLinesAreStoredAndRenumbered()
        BalanceSheetBus.Update(New BalanceSheetEntity With {.ID = 2, .Name = "Cash and equivalents"})
        BalanceSheetBus.Save(New BalanceSheetEntity With {.ID = 3, .Name = "Receivables"})
        BalanceSheetBus.Delete(New BalanceSheetEntity With {.ID = 1})
        ' Moves Receivables from 3 to 4, so the list becomes 2 and 4 and ID 3 no longer exists.
        BalanceSheetBus.UpdateID(3, 4)
        Assert.Equal({2, 4}, IDs(BalanceSheetBus.GetListTable()))
        Assert.Equal("Cash and equivalents", BalanceSheetBus.GetItemByKey(2).Name)
        Assert.Equal("Receivables", CType(BalanceSheetBus.GetListHash()(4), BalanceSheetEntity).Name)
        Assert.False(BalanceSheetBus.isExist(3))
        ' A number already taken is refused and both lines stay.
        Assert.ThrowsAny(Of Exception)(Function() BalanceSheetBus.UpdateID(2, 4))
        ' Still two lines after the refused renumber.
        Assert.Equal(2, BalanceSheetBus.GetListArr().Count)
    End Sub

    <Fact>
    Public Sub IncomeStatementLinesAreStoredAndRenumbered()
        IncomeStatementBus.Update(New IncomeStatementEntity With {.ID = 1, .Name = "Net revenue"})
        IncomeStatementBus.Save(New IncomeStatementEntity With {.ID = 3, .Name = "Gross profit"})
        IncomeStatementBus.Delete(New IncomeStatementEntity With {.ID = 2})
        ' Reuses number 2, which the delete just freed.
        IncomeStatementBus.UpdateID(3, 2)
        Assert.Equal({1, 2}, IDs(IncomeStatementBus.GetListTable()))
        Assert.Equal("Net revenue", IncomeStatementBus.GetItemByKey(1).Name)
        ' Index 1 of the array holds ID 2, the renumbered Gross profit.
        Assert.Equal("Gross profit", CType(IncomeStatementBus.GetListArr()(1), IncomeStatementEntity).Name)
        Assert.False(IncomeStatementBus.isExist(3))
    End Sub

    <Fact>
    Public Sub NoteLinesAreListedByGroupAndCommonInfo()
        FinancialInterpretationBus.Update(New FinancialInterpretationEntity With {.ID = 5, .GroupID = 2, .Name = "Bank deposits"})
        FinancialInterpretationBus.Save(New FinancialInterpretationEntity With {.ID = 6, .GroupID = 2, .Name = "Cash in transit"})
        FinancialInterpretationBus.Delete(New FinancialInterpretationEntity With {.ID = 4})
        Assert.Equal({3, 5, 6}, IDs(FinancialInterpretationBus.GetListByGroup(2)))
        Assert.Equal({5, 6}, IDs(FinancialInterpretationBus.GetListByGroupNoHeader(2)))
        Assert.Equal({1, 2}, IDs(FinancialInterpretationBus.GetListForCommonInfo()))
        Dim info As DataTable = FinancialInterpretationBus.GetListForCommonInfo_Year(2026)
        Assert.Equal({1, 2}, IDs(info))
        Assert.True(info.Rows(0).IsNull("Content"))
        Assert.Equal("Joint stock", info.Rows(1)("Content"))
        Assert.Equal("Bank deposits", FinancialInterpretationBus.GetItemByKey(5).Name)
        Assert.True(FinancialInterpretationBus.GetItemByKey(3).IsHeader)
        ' Five seeded lines, plus 6, minus 4, gives five.
        Assert.Equal(5, FinancialInterpretationBus.GetListArr().Count)
    End Sub

    <Fact>
    Public Sub NoteFiguresAreKeptByGroupAndYear()
        FinancialInterpretation_balanceBus.Update(New FinancialInterpretation_balanceEntity With {.ID = 4, .Year = 2026, .Amount = 12})
        FinancialInterpretation_balanceBus.Save(New FinancialInterpretation_balanceEntity With {.ID = 5, .Year = 2025, .Amount = 25})
        FinancialInterpretation_balanceBus.Delete(New FinancialInterpretation_balanceEntity With {.ID = 5, .Year = 2026})
        Dim year2026 As DataTable = FinancialInterpretation_balanceBus.ListByGroup_Year(2, 2026)
        Assert.Equal({4}, IDs(year2026))
        Assert.Equal(12.0, CDbl(year2026.Rows(0)("Amount")))
        ' 2025 holds the seeded 4 at 7 and the newly saved 5 at 25.
        Assert.Equal({4, 5}, IDs(FinancialInterpretation_balanceBus.ListByGroup_Year(2, 2025)))
        Assert.Equal(25.0, FinancialInterpretation_balanceBus.GetItemByKey(5, 2025).Amount)
        Assert.Equal("Joint stock", FinancialInterpretation_balanceBus.GetItemByKey(2, 2026).Content)
        ' Four seeded rows, plus 5/2025, minus 5/2026, gives four.
        Assert.Equal(4, FinancialInterpretation_balanceBus.GetListTable().Rows.Count)
        ' The hash key is the ID and the year joined by a tab, and 4/2025 keeps its seeded 7.
        Assert.Equal(7.0, CType(FinancialInterpretation_balanceBus.GetListHash()("4" & vbTab & "2025"), FinancialInterpretation_balanceEntity).Amount)
    End Sub
End Class
