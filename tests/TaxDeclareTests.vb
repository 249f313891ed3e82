''' <summary>
''' Checks the business classes for tax declaration lines, their monthly amounts, company income tax
''' lines with yearly amounts, and declare items tied to an invoice type. The constructor empties
''' the five tables and reseeds the same rows. xUnit builds a fresh instance for each test, so every
''' test starts from two declaration lines with four monthly amounts and two income tax lines with
''' three yearly amounts. The tests write through AddNew, Update, Save, Delete and UpdateID on each
''' Bus class. They then read back through list tables, entity arrays, hashes and key lookups to
''' check keys, order and joined names.
''' </summary>
Public Class TaxDeclareTests
    Public Sub New()
        Database.Empty("TaxDeclareReport", "TaxDeclareReport_balance", "DeclareItem", "CompanyIncomeTax", "CompanyIncomeTax_balance")
        TaxDeclareReportBus.AddNew(New TaxDeclareReportEntity With {.ID = 1, .Name = "Input VAT"})
        TaxDeclareReportBus.AddNew(New TaxDeclareReportEntity With {.ID = 2, .Name = "Output VAT"})
        ' The balance key is ID, Month and Year together: ID 1 has amounts in January 2026,
        ' February 2026 and January 2025, and ID 2 only in January 2026, which makes the four rows
        ' that later counts start from.
        TaxDeclareReport_balanceBus.AddNew(New TaxDeclareReport_balanceEntity With {.ID = 1, .Month = 1, .Year = 2026, .Amount = 100})
        TaxDeclareReport_balanceBus.AddNew(New TaxDeclareReport_balanceEntity With {.ID = 2, .Month = 1, .Year = 2026, .Amount = 200})
        TaxDeclareReport_balanceBus.AddNew(New TaxDeclareReport_balanceEntity With {.ID = 1, .Month = 2, .Year = 2026, .Amount = 150})
        TaxDeclareReport_balanceBus.AddNew(New TaxDeclareReport_balanceEntity With {.ID = 1, .Month = 1, .Year = 2025, .Amount = 90})
        CompanyIncomeTaxBus.AddNew(New CompanyIncomeTaxEntity With {.ID = 1, .Name = "Revenue"})
        CompanyIncomeTaxBus.AddNew(New CompanyIncomeTaxEntity With {.ID = 2, .Name = "Taxable income"})
        ' Yearly amounts are keyed by ID and Year, so ID 1 holds separate rows for 2026 and 2025.
        CompanyIncomeTax_balanceBus.AddNew(New CompanyIncomeTax_balanceEntity With {.ID = 1, .Year = 2026, .Amount = 500})
        CompanyIncomeTax_balanceBus.AddNew(New CompanyIncomeTax_balanceEntity With {.ID = 2, .Year = 2026, .Amount = 100})
        CompanyIncomeTax_balanceBus.AddNew(New CompanyIncomeTax_balanceEntity With {.ID = 1, .Year = 2025, .Amount = 400})
    End Sub

    ''' <summary>
    ''' Keeps the row order of the table, so asserting on its result also checks the order a listing
    ''' returns.
    ''' </summary>
    Private Shared Function IDs(ByVal table As DataTable) As Integer()
        Return table.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("ID"))).ToArray()
    End Function

    <Fact>
    Public Sub DeclarationLinesAreStoredAndRenumbered()
        TaxDeclareReportBus.Update(New TaxDeclareReportEntity With {.ID = 1, .Name = "VAT deductible"})
        ' Save on a number not yet stored adds it, since declaration 3 is later found under 7.
        TaxDeclareReportBus.Save(New TaxDeclareReportEntity With {.ID = 3, .Name = "VAT payable"})
        TaxDeclareReportBus.Delete(New TaxDeclareReportEntity With {.ID = 2})
        ' UpdateID moves declaration 3 to number 7, so afterwards 3 is gone and 7 carries its
        ' name.
        TaxDeclareReportBus.UpdateID(3, 7)
        ' Expected {1, 7}: 2 was deleted and 3 renumbered, and the table lists by ID.
        Assert.Equal({1, 7}, IDs(TaxDeclareReportBus.GetListTable()))
        Assert.Equal("VAT deductible", TaxDeclareReportBus.GetItemByKey(1).Name)
        ' GetListHash is keyed by the integer ID, here the new number 7.
        Assert.Equal("VAT payable", CType(TaxDeclareReportBus.GetListHash()(7), TaxDeclareReportEntity).Name)
        Assert.False(TaxDeclareReportBus.isExist(3))
        ' A number already taken is refused and both lines stay.
        Assert.ThrowsAny(Of Exception)(Function() TaxDeclareReportBus.UpdateID(1, 7))
        Assert.Equal("VAT deductible", TaxDeclareReportBus.GetItemByKey(1).Name)
    End Sub

    <Fact>
    Public Sub DeclarationAmountsAreKeptByMonthAndYear()
        ' Only the January 2026 amount of ID 1 changes, from 100 to 110.
        TaxDeclareReport_balanceBus.Update(New TaxDeclareReport_balanceEntity With {.ID = 1, .Month = 1, .Year = 2026, .Amount = 110})
        ' ID 2 had no February 2026 row, so Save inserts one with 250.
        TaxDeclareReport_balanceBus.Save(New TaxDeclareReport_balanceEntity With {.ID = 2, .Month = 2, .Year = 2026, .Amount = 250})
        ' The delete names all three key parts, so only the January 2025 row of ID 1 goes.
        TaxDeclareReport_balanceBus.Delete(New TaxDeclareReport_balanceEntity With {.ID = 1, .Month = 1, .Year = 2025})
        Dim january As DataTable = TaxDeclareReport_balanceBus.ListByMonth_Year(1, 2026)
        Assert.Equal({1, 2}, IDs(january))
        Assert.Equal({110.0, 200.0}, january.Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r("Amount"))).ToArray())
        ' ListByMonth_Year joins each amount to its declaration name; row 1 is ID 2, Output VAT.
        Assert.Equal("Output VAT", january.Rows(1)("Name"))
        Assert.Equal(150.0, TaxDeclareReport_balanceBus.GetItemByKey(1, 2, 2026).Amount)
        Assert.Equal(250.0, TaxDeclareReport_balanceBus.GetItemByKey(2, 2, 2026).Amount)
        Assert.Null(TaxDeclareReport_balanceBus.GetItemByKey(1, 1, 2025))
        ' Four seeded rows, plus the one Save added, less the one deleted, leaves four.
        Assert.Equal(4, TaxDeclareReport_balanceBus.GetListTable().Rows.Count)
    End Sub

    <Fact>
    Public Sub AmountRenumberingKeepsToItsMonthAndDeleteByIDTakesEveryMonth()
        ' With month and year given, only the January 2026 row of ID 1 becomes 3; its February row
        ' keeps ID 1, as the next checks show.
        TaxDeclareReport_balanceBus.UpdateID(1, 3, 1, 2026)
        Assert.Equal({2, 3}, IDs(TaxDeclareReport_balanceBus.ListByMonth_Year(1, 2026)))
        Assert.Equal(150.0, TaxDeclareReport_balanceBus.GetItemByKey(1, 2, 2026).Amount)
        ' DeleteByID ignores the period: the February 2026 and January 2025 rows of ID 1 both go,
        ' while the renumbered row 3 keeps its 100.
        TaxDeclareReport_balanceBus.DeleteByID(1)
        Assert.Empty(TaxDeclareReport_balanceBus.ListByMonth_Year(2, 2026).Rows)
        Assert.Empty(TaxDeclareReport_balanceBus.ListByMonth_Year(1, 2025).Rows)
        Assert.Equal(100.0, TaxDeclareReport_balanceBus.GetItemByKey(3, 1, 2026).Amount)
    End Sub

    <Fact>
    Public Sub DeclareItemsAreListedByInvoiceType()
        DeclareItemBus.AddNew(New DeclareItemEntity With {.ID = 1, .Name = "Goods", .InvoiceTypeID = 1})
        DeclareItemBus.AddNew(New DeclareItemEntity With {.ID = 2, .Name = "Services", .InvoiceTypeID = 1})
        DeclareItemBus.AddNew(New DeclareItemEntity With {.ID = 3, .Name = "Fixed assets", .InvoiceTypeID = 2})
        DeclareItemBus.Update(New DeclareItemEntity With {.ID = 1, .Name = "Goods sold", .InvoiceTypeID = 1})
        ' Save on existing item 3 rewrites it and moves it to invoice type 1, so type 2 ends up
        ' empty.
        DeclareItemBus.Save(New DeclareItemEntity With {.ID = 3, .Name = "Fixed assets", .InvoiceTypeID = 1})
        DeclareItemBus.Delete(New DeclareItemEntity With {.ID = 2})
        ' After the update and delete, type 1 holds items 1 and 3 in ID order.
        Assert.Equal({"Goods sold", "Fixed assets"}, DeclareItemBus.ListByInvoiceTypeID(1).Cast(Of DeclareItemEntity)().Select(Function(d) d.Name).ToArray())
        Assert.Equal("DeclareItem", DeclareItemBus.ListTableByInvoiceTypeID(1).TableName)
        Assert.Empty(DeclareItemBus.ListTableByInvoiceTypeID(2).Rows)
        Assert.Equal(1, DeclareItemBus.GetItemByKey(3).InvoiceTypeID)
        Assert.True(DeclareItemBus.isExist(1))
        Assert.False(DeclareItemBus.isExist(2))
    End Sub

    <Fact>
    Public Sub CompanyIncomeTaxLinesAreStoredAndRenumbered()
        CompanyIncomeTaxBus.Update(New CompanyIncomeTaxEntity With {.ID = 1, .Name = "Sales"})
        CompanyIncomeTaxBus.Save(New CompanyIncomeTaxEntity With {.ID = 3, .Name = "Tax due"})
        CompanyIncomeTaxBus.Delete(New CompanyIncomeTaxEntity With {.ID = 2})
        CompanyIncomeTaxBus.UpdateID(3, 9)
        ' GetListArr returns entities in ID order: 2 was deleted and 3 renumbered to 9.
        Assert.Equal({1, 9}, CompanyIncomeTaxBus.GetListArr().Cast(Of CompanyIncomeTaxEntity)().Select(Function(c) c.ID).ToArray())
        Assert.Equal("Sales", CompanyIncomeTaxBus.GetItemByKey(1).Name)
        Assert.Equal("Tax due", CType(CompanyIncomeTaxBus.GetListHash()(9), CompanyIncomeTaxEntity).Name)
        Assert.Equal(2, CompanyIncomeTaxBus.GetListTable().Rows.Count)
    End Sub

    <Fact>
    Public Sub BalanceHashesKeepALineInEveryPeriod()
        ' The monthly hash holds one entry per ID and period, four seeded rows in all.
        Dim monthly As Hashtable = TaxDeclareReport_balanceBus.GetListHash()
        Assert.Equal(4, monthly.Count)
        ' A monthly key joins ID, month and year with tabs, so ID 1 in February 2026 is found
        ' under 1, 2 and 2026.
        Assert.Equal(150.0, CType(monthly("1" & vbTab & "2" & vbTab & "2026"), TaxDeclareReport_balanceEntity).Amount)
        Dim yearly As Hashtable = CompanyIncomeTax_balanceBus.GetListHash()
        Assert.Equal(3, yearly.Count)
        ' Yearly keys join just the ID and year with a tab.
        Assert.Equal(400.0, CType(yearly("1" & vbTab & "2025"), CompanyIncomeTax_balanceEntity).Amount)
    End Sub

    <Fact>
    Public Sub CompanyIncomeTaxAmountsAreKeptAndRenumberedByYear()
        CompanyIncomeTax_balanceBus.Update(New CompanyIncomeTax_balanceEntity With {.ID = 2, .Year = 2026, .Amount = 120})
        ' Save adds a 2025 row for ID 2 because none existed; the 2026 row just updated to 120 is
        ' untouched.
        CompanyIncomeTax_balanceBus.Save(New CompanyIncomeTax_balanceEntity With {.ID = 2, .Year = 2025, .Amount = 80})
        ' Renumbers ID 1 only in 2026; its 2025 row with 400 stays under ID 1.
        CompanyIncomeTax_balanceBus.UpdateID(1, 5, 2026)
        Dim year2026 As DataTable = CompanyIncomeTax_balanceBus.ListByYear(2026)
        Assert.Equal({2, 5}, IDs(year2026))
        ' Rows come in ID order and carry the line name joined from CompanyIncomeTax, so row 0 is
        ' ID 2 with its updated 120.
        Assert.Equal("Taxable income", year2026.Rows(0)("Name"))
        Assert.Equal(120.0, CDbl(year2026.Rows(0)("Amount")))
        Assert.Equal(400.0, CompanyIncomeTax_balanceBus.GetItemByKey(1, 2025).Amount)
        CompanyIncomeTax_balanceBus.Delete(New CompanyIncomeTax_balanceEntity With {.ID = 1, .Year = 2025})
        Assert.Equal({2}, IDs(CompanyIncomeTax_balanceBus.ListByYear(2025)))
        ' Three seeded rows, plus the 2025 row Save added, less the one deleted, leaves three.
        Assert.Equal(3, CompanyIncomeTax_balanceBus.ListData().Rows.Count)
    End Sub
End Class
