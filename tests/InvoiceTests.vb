''' <summary>
''' VAT invoices, their books and links, and free invoices. In July 2031 purchases N9I1 (lines
''' N9I1a, N9I1b, cost N9C1) and N9I2 (line N9I2a) come in and sale N9E1 (lines N9E1a, N9E1b)
''' goes out; invoice INV1 (declaration item 2) covers N9I1a, N9I2a and N9C1, INV2 (item 3) covers
''' N9E1a, INV3 (item 2, August) covers N9I1b. The year and the objects are kept apart from the
''' other test classes.
''' </summary>
Public Class InvoiceTests
    Public Sub New()
        ' Links, books, pages and the purchase, sale and other voucher tables are all emptied, so
        ' the joins checked below see only the rows this class writes.
        Database.Empty("Invoice", "InvoiceType", "TaxRate", "UseCaseGoodsAndService", "InvoiceIssue", "InvoiceIssueDetail",
                       "InvoiceListIssue", "InvoicePage", "Invoice_Voucher", "Invoice_expdt", "Invoice_impCost", "Invoice_impdt",
                       "FreeInvoice", "FreeInvoiceDetail", "Import", "ImportDetail", "ImportCost", "A1_Export", "ExportDetail",
                       "OtherTrans", "OtherTransDetail")
        ' INV1 and INV3 share one object name and INV2 has another, which is what the name filters
        ' below tell apart.
        AddInvoice("INV1", 2, "0000101", #7/5/2031#, "Hoa Sen")
        AddInvoice("INV2", 3, "0000102", #7/20/2031#, "Minh Chau")
        AddInvoice("INV3", 2, "0000103", #8/2/2031#, "Hoa Sen")
        ImportBus.AddNew(New ImportEntity With {.ID = "N9I1", .ImportTypeID = 1, .Number = "N9-01", .[Date] = #7/1/2031#})
        ' Only N9I2 names INV1 on its header, while N9I1 is tied to invoices only through the link
        ' rows added below; the two routes give different results later.
        ImportBus.AddNew(New ImportEntity With {.ID = "N9I2", .ImportTypeID = 1, .Number = "N9-02", .[Date] = #7/2/2031#,
                         .InvoiceID = "INV1"})
        ' Three lines of one product, each with 2 units, 300 and 30 tax; N9I1 gets two of them and
        ' N9I2 one.
        For Each line As String() In {({"N9I1a", "N9I1"}), ({"N9I1b", "N9I1"}), ({"N9I2a", "N9I2"})}
            ImportDetailBus.AddNew(New ImportDetailEntity With {.ID = line(0), .ImportID = line(1), .ProductID = "N9G1",
                                   .Quantity = 2, .Amount = 300, .TaxAmount = 30})
        Next
        ImportCostBus.AddNew(New ImportCostEntity With {.ID = "N9C1", .ImportID = "N9I1", .Amount = 40, .TaxAmount = 4})
        ExportBus.AddNew(New ExportEntity With {.ID = "N9E1", .ExportTypeID = 1, .Number = "N9-03", .[Date] = #7/15/2031#,
                         .InvoiceID = "INV2"})
        ' N9E1b is never linked in the setup, so it gives the unlinked case for sales.
        ExportDetailBus.AddNew(New ExportDetailEntity With {.ID = "N9E1a", .ExportID = "N9E1", .ProductID = "N9G1", .Quantity = 1})
        ExportDetailBus.AddNew(New ExportDetailEntity With {.ID = "N9E1b", .ExportID = "N9E1", .ProductID = "N9G1", .Quantity = 3})
        ' INV1 links lines from two purchases plus one cost, and INV3 links the other line of
        ' N9I1, so N9I1 is split over two invoices.
        Invoice_impdtBus.AddNew(New Invoice_impdtEntity With {.InvoiceID = "INV1", .ImportDetailID = "N9I1a"})
        Invoice_impdtBus.AddNew(New Invoice_impdtEntity With {.InvoiceID = "INV1", .ImportDetailID = "N9I2a"})
        Invoice_impdtBus.AddNew(New Invoice_impdtEntity With {.InvoiceID = "INV3", .ImportDetailID = "N9I1b"})
        Invoice_impCostBus.AddNew(New Invoice_impCostEntity With {.InvoiceID = "INV1", .ImportCostID = "N9C1"})
        Invoice_expdtBus.AddNew(New Invoice_expdtEntity With {.InvoiceID = "INV2", .ExportDetailID = "N9E1a"})
    End Sub

    Private Shared Sub AddInvoice(ByVal id As String, ByVal declareItem As Integer, ByVal number As String, ByVal day As Date,
                                  ByVal objectName As String)
        ' Every invoice gets type 1, the same serial and the same amounts; only the declaration
        ' item, number, date and object name differ.
        InvoiceBus.AddNew(New InvoiceEntity With {.ID = id, .InvoiceTypeID = 1, .DeclareItemID = declareItem, .Serial = "AA/31P",
                          .InvoiceNumber = number, .[Date] = day, .ObjectName = objectName, .Amount = 1000, .TaxRate = 10,
                          .TaxAmount = 100})
    End Sub

    ''' <summary>
    ''' Returns one column as strings in row order, writing "-" for a DB null so an unlinked row can
    ''' be asserted; the column defaults to ID.
    ''' </summary>
    Private Shared Function Column(ByVal table As DataTable, Optional ByVal name As String = "ID") As String()
        Return table.Rows.Cast(Of DataRow)().Select(Function(r) If(r.IsNull(name), "-", CStr(r(name)))).ToArray()
    End Function

    Private Shared Function IDs(ByVal list As ArrayList) As String()
        ' Reads the ID property late-bound through CallByName, so one helper serves ArrayLists of
        ' any entity type that has an ID property; an element without one fails at run time.
        Return list.Cast(Of Object)().Select(Function(e) CStr(CallByName(e, "ID", CallType.Get))).ToArray()
    End Function

    <Fact>
    Public Sub InvoicesAreListedByPeriodDeclarationItemAndStatus()
        ' INV2 lies on the end bound and is expected in the result, so the end is inclusive; INV3
        ' falls in the next month and is left out.
        Assert.Equal({"INV1", "INV2"}, Column(InvoiceBus.ListInTimePeriod(#7/1/2031#, #7/20/2031#)))
        ' INV3 has declaration item 2 too but lies in another month, so only INV1 matches.
        Assert.Equal({"INV1"}, IDs(InvoiceBus.ListByDeclareItem_Month_Year(2, 7, 2031)))
        ' The items arrive as one string separated by comma and space; an item with no invoice,
        ' such as "4", gives an empty list.
        Assert.Equal({"INV1", "INV2"}, IDs(InvoiceBus.ListByMonth_Year_InItems(7, 2031, "2, 3")))
        Assert.Empty(InvoiceBus.ListByMonth_Year_InItems(7, 2031, "4"))
        InvoiceBus.UpdateStatus("INV2", 0)
        ' A status of 0 leaves INV2 out of the active list, but the row count below shows it is
        ' still stored.
        Assert.Equal({"INV1", "INV3"}, Column(InvoiceBus.ListActive()))
        Assert.Equal(3, InvoiceBus.GetListTable().Rows.Count)
    End Sub

    <Fact>
    Public Sub InvoiceWritesChangeTheStoredRowsAndADeleteTakesItsLinks()
        Dim inv As InvoiceEntity = InvoiceBus.GetItemByKey("INV1")
        Assert.Equal("Hoa Sen", inv.ObjectName)
        inv.Amount = 2000
        ' Update writes back the changed amount of an entity read through GetItemByKey.
        InvoiceBus.Update(inv)
        ' Save with an ID that is not stored yet inserts the row, as isExist then shows.
        InvoiceBus.Save(New InvoiceEntity With {.ID = "INV4", .DeclareItemID = 3, .InvoiceNumber = "0000104", .[Date] = #7/30/2031#})
        Assert.Equal(2000.0, InvoiceBus.GetItemByKey("INV1").Amount)
        Assert.True(InvoiceBus.isExist("INV4"))
        InvoiceBus.Delete(New InvoiceEntity With {.ID = "INV1"})
        ' GetItemByKey is expected to return Nothing for a missing key.
        Assert.Null(InvoiceBus.GetItemByKey("INV1"))
        ' Deleting INV1 also removes its line and cost links, while INV3's link to N9I1b is kept,
        ' as the last assertion shows.
        Assert.Empty(Column(Invoice_impdtBus.ListDataByInvoiceID("INV1"), "ImportDetailID"))
        Assert.Empty(Column(Invoice_impCostBus.ListDataByInvoiceID("INV1"), "ImportCostID"))
        Assert.Equal({"INV3"}, Invoice_impdtBus.GetListArr().Cast(Of Invoice_impdtEntity)().Select(Function(l) l.InvoiceID).ToArray())
    End Sub

    <Fact>
    Public Sub TypesRatesAndUseCasesAreStoredAndReadBack()
        InvoiceTypeBus.AddNew(New InvoiceTypeEntity With {.ID = 1, .Name = "Purchase"})
        InvoiceTypeBus.AddNew(New InvoiceTypeEntity With {.ID = 2, .Name = "Sale"})
        ' Save with an ID already stored overwrites that row instead of adding a second one.
        InvoiceTypeBus.Save(New InvoiceTypeEntity With {.ID = 2, .Name = "Sales"})
        Assert.Equal("Sales", InvoiceTypeBus.GetItemByKey(2).Name)
        Assert.True(InvoiceTypeBus.isExist(1))
        TaxRateBus.AddNew(New TaxRateEntity With {.ID = "R10", .Name = "Ten percent", .TaxType = "VAT", .Rate = 10})
        TaxRateBus.AddNew(New TaxRateEntity With {.ID = "R5", .Name = "Five percent", .TaxType = "VAT", .Rate = 5})
        TaxRateBus.Update(New TaxRateEntity With {.ID = "R5", .Name = "Five percent", .TaxType = "VAT", .Rate = 8})
        TaxRateBus.Delete(New TaxRateEntity With {.ID = "R10"})
        Assert.Equal(8.0, TaxRateBus.GetItemByKey("R5").Rate)
        ' The lower-case "r5" is expected to match R5, so the key lookup ignores case.
        Assert.True(TaxRateBus.isExist("r5"))
        Assert.False(TaxRateBus.isExist("R10"))
        UseCaseGoodsAndServiceBus.AddNew(New UseCaseGoodsAndServiceEntity With {.ID = 1, .Name = "Taxable"})
        UseCaseGoodsAndServiceBus.AddNew(New UseCaseGoodsAndServiceEntity With {.ID = 2, .Name = "Both"})
        UseCaseGoodsAndServiceBus.Update(New UseCaseGoodsAndServiceEntity With {.ID = 2, .Name = "Taxable and not"})
        Assert.Equal("Taxable and not", UseCaseGoodsAndServiceBus.GetItemByKey(2).Name)
        Assert.True(UseCaseGoodsAndServiceBus.isExist(1))
        ' Two inserts and an update of one of them leave two rows.
        Assert.Equal(2, UseCaseGoodsAndServiceBus.GetListArr().Count)
    End Sub

    <Fact>
    Public Sub BooksTheirLinesAndPages()
        ' GetMaxID gives 0 on an empty table.
        Assert.Equal(0, InvoiceListIssueBus.GetMaxID())
        InvoiceIssueBus.AddNew(New InvoiceIssueEntity With {.ID = "IS1", .Number = "01/TB", .[Date] = #6/1/2031#})
        InvoiceIssueBus.AddNew(New InvoiceIssueEntity With {.ID = "IS2", .Number = "02/TB", .[Date] = #6/2/2031#})
        For Each d As String() In {({"D1", "IS1", "Sale invoice", "AA/31P"}), ({"D2", "IS1", "Sale invoice", "AB/31P"}),
                                    ({"D3", "IS2", "Receipt", "RC/31P"})}
            ' Only D2 is marked as in use, and that is the detail GetItemIsUsing is expected to
            ' find.
            InvoiceIssueDetailBus.AddNew(New InvoiceIssueDetailEntity With {.ID = d(0), .InvoiceIssueID = d(1), .Name = d(2),
                                         .Serial = d(3), .FromNumber = 1, .ToNumber = 50, .IsUsing = (d(0) = "D2")})
        Next
        Assert.Equal({"D1", "D2"}, Column(InvoiceIssueDetailBus.ListByInvoiceIssueID("IS1")))
        Assert.Equal("AB/31P", InvoiceIssueDetailBus.GetItemIsUsing().Serial)
        ' D3 is named differently and does not match "Sale"; "IS" matches both book IDs.
        Assert.Equal({"D1", "D2"}, IDs(InvoiceIssueDetailBus.SearchByName("Sale")))
        Assert.Equal({"IS1", "IS2"}, IDs(InvoiceIssueBus.SearchByID("IS")))
        ' Deleting book IS1 removes its details D1 and D2 as well, leaving D3.
        InvoiceIssueBus.Delete(New InvoiceIssueEntity With {.ID = "IS1"})
        Assert.Equal({"D3"}, IDs(InvoiceIssueDetailBus.GetListArr()))
        InvoiceListIssueBus.AddNew(New InvoiceListIssueEntity With {.ID = 1, .InvoiceIssueDetailID = "D3", .FromNumber = 1, .ToNumber = 2})
        InvoiceListIssueBus.AddNew(New InvoiceListIssueEntity With {.ID = 2, .InvoiceIssueDetailID = "D3", .FromNumber = 3, .ToNumber = 3})
        For Each p As Integer() In {({1, 1}), ({2, 1}), ({3, 2})}
            ' Pages 1 and 2 belong to list issue 1 and page 3 to list issue 2; each number is the
            ' page ID padded to seven digits, so 1 gives "0000001".
            InvoicePageBus.AddNew(New InvoicePageEntity With {.ID = p(0), .InvoiceListIssueID = p(1), .InvoiceNumber = p(0).ToString("0000000")})
        Next
        ' GetMaxID returns the highest ID, not a count: 2 for list issues and 3 for pages.
        Assert.Equal(2, InvoiceListIssueBus.GetMaxID())
        Assert.Equal(3, InvoicePageBus.GetMaxID())
        Assert.Equal({"0000001", "0000002"}, Column(InvoicePageBus.ListByInvoiceListIssueID(1), "InvoiceNumber"))
        InvoiceListIssueBus.Delete(New InvoiceListIssueEntity With {.ID = 1})
        ' Deleting list issue 1 takes pages 1 and 2 with it, and the helper returns page 3's ID as
        ' the string "3".
        Assert.Equal({"3"}, Column(InvoicePageBus.GetListTable()))
    End Sub

    <Fact>
    Public Sub PrintedInvoicesTheHighestNumberInTheBookAndTheCheckBeforePrinting()
        ' With no book detail in use and no printed invoice yet, the new number is an empty
        ' string.
        Assert.Equal("", Invoice_VoucherBus.GetNewInvoiceNumber())
        ' D2, with serial AB/31P, is the detail in use, so its serial decides which printed
        ' invoices count below.
        InvoiceIssueDetailBus.AddNew(New InvoiceIssueDetailEntity With {.ID = "D2", .Serial = "AB/31P", .IsUsing = True})
        TaxRateBus.AddNew(New TaxRateEntity With {.ID = "R10", .TaxType = "VAT", .Rate = 10})
        For Each v As Object() In {({"V1", "AB/31P", "0000009", #7/3/2031#}), ({"V2", "AB/31P", "0000010", #7/8/2031#}),
                                   ({"V3", "AA/31P", "0000050", #6/30/2031#})}
            Invoice_VoucherBus.AddNew(New Invoice_VoucherEntity With {.VoucherID = v(0), .SeriNumber = v(1), .InvoiceNumber = v(2),
                                      .InvoiceDate = v(3), .PrintNumber = 2, .TaxRateID = "R10"})
        Next
        ' V2's 0000010 is the highest number under AB/31P; V3's 0000050 is under another serial
        ' and is passed over.
        Assert.Equal("0000010", Invoice_VoucherBus.GetNewInvoiceNumber())
        ' Each check returns the ID of a stored invoice on the same serial whose number and date
        ' clash with the given ones, or an empty string. Here the number is V2's own.
        Assert.Equal("V2", Invoice_VoucherBus.CheckForPrintInvoice("V4", "AB/31P", "0000010", #7/9/2031#))
        ' 0000011 is higher than both stored numbers but dated before V2, so it clashes with V2.
        Assert.Equal("V2", Invoice_VoucherBus.CheckForPrintInvoice("V4", "AB/31P", "0000011", #7/5/2031#))
        ' 0000008 is below V1's 0000009 but dated after V1, so it clashes with V1; against V2 it
        ' is both lower and earlier, which is in order.
        Assert.Equal("V1", Invoice_VoucherBus.CheckForPrintInvoice("V4", "AB/31P", "0000008", #7/4/2031#))
        ' Higher than both stored numbers and dated after both, so there is no clash.
        Assert.Equal("", Invoice_VoucherBus.CheckForPrintInvoice("V4", "AB/31P", "0000011", #7/9/2031#))
        ' V2 checked with its own number and date does not clash with itself.
        Assert.Equal("", Invoice_VoucherBus.CheckForPrintInvoice("V2", "AB/31P", "0000010", #7/8/2031#))
        ' V3 is dated in the month before and is left out.
        Assert.Equal({"V1", "V2"}, Column(Invoice_VoucherBus.ListInvoiceByMonth_Year(7, 2031), "VoucherID"))
        ' V1's rate comes through its TaxRateID, R10, whose type is VAT, giving 10; asking for
        ' another tax type gives 0.
        Assert.Equal(10, Invoice_VoucherBus.GetTaxRateValue("V1", "VAT"))
        Assert.Equal(0, Invoice_VoucherBus.GetTaxRateValue("V1", "SCT"))
        Assert.Equal(2, Invoice_VoucherBus.GetPrintNumberByVoucherID("V1"))
        ' An unknown voucher gives a print count of 0.
        Assert.Equal(0, Invoice_VoucherBus.GetPrintNumberByVoucherID("V9"))
    End Sub

    <Fact>
    Public Sub PurchaseLinesAndCostsAreFoundThroughTheLinksAndDroppedByPurchase()
        Assert.Equal({"N9C1", "N9I1a", "N9I2a"}, Column(GlobalBus.getInvoiceDetail_impdt_impcost("INV1")))
        ' Only N9I2a comes back because this goes through the purchase header's InvoiceID, which
        ' only N9I2 sets, and not through the link rows.
        Assert.Equal({"N9I2a"}, Column(GlobalBus.getImportDetailByInvoiceID("INV1")))
        ' N9I1's two lines are linked to INV1 and INV3, so each line row carries its own invoice.
        Assert.Equal({"INV1", "INV3"}, Column(GlobalBus.getImportDetailByImportID("N9I1"), "InvoiceID"))
        ' Both lines linked to INV1, the item-2 invoice of the month, are found, and an empty name
        ' filter matches every object.
        Assert.Equal({"N9I1a", "N9I2a"}, Column(InvoiceBus.SearchAllImport(2, 7, 2031, ""), "ImportDetailID"))
        ' Part of INV1's object name still finds both lines, while the other object's name below
        ' finds none for item 2.
        Assert.Equal({"N9I1a", "N9I2a"}, Column(InvoiceBus.SearchAllImport(2, 7, 2031, "Hoa"), "ImportDetailID"))
        Assert.Empty(Column(InvoiceBus.SearchAllImport(2, 7, 2031, "Minh")))
        ' INV3's link is left out because INV3 lies in the next month, so only the two INV1 links
        ' remain.
        Assert.Equal({"INV1", "INV1"}, Column(Invoice_impdtBus.ListInTimePeriod(#7/1/2031#, #7/31/2031#), "InvoiceID"))
        Assert.True(Invoice_impCostBus.isExist("INV1", "N9C1"))
        Assert.NotNull(Invoice_impdtBus.GetItemByKey("INV3", "N9I1b"))
        ' Only the link between INV1 and N9I1's line N9I1a goes; N9I2a, the cost N9C1 and INV3's
        ' link to N9I1b are kept.
        Assert.Equal(1, GlobalBus.DeleteInvoiceImportDetailByImportID("N9I1", "INV1"))
        Assert.Equal({"N9C1", "N9I2a"}, Column(GlobalBus.getInvoiceDetail_impdt_impcost("INV1")))
        Assert.True(Invoice_impdtBus.isExist("INV3", "N9I1b"))
        Invoice_impCostBus.Delete(New Invoice_impCostEntity With {.InvoiceID = "INV1", .ImportCostID = "N9C1"})
        Invoice_impdtBus.Delete(New Invoice_impdtEntity With {.InvoiceID = "INV1", .ImportDetailID = "N9I2a"})
        ' With the last cost and line links deleted, INV1 has no linked rows left.
        Assert.Empty(Column(GlobalBus.getInvoiceDetail_impdt_impcost("INV1")))
    End Sub

    <Fact>
    Public Sub SaleLinesAreFoundThroughTheLinksAndDroppedBySale()
        Assert.Equal({"N9E1a"}, Column(GlobalBus.getInvoiceDetail_expdt("INV2")))
        ' Both lines of N9E1 come back because this goes through the sale header's InvoiceID
        ' rather than the link rows.
        Assert.Equal({"N9E1a", "N9E1b"}, Column(GlobalBus.getExportDetailByInvoiceID("INV2")))
        ' The unlinked N9E1b has a null invoice, which the helper shows as "-".
        Assert.Equal({"INV2", "-"}, Column(GlobalBus.getExportDetailByExportID("N9E1"), "InvoiceID"))
        ' The name filter works as it does for purchases, here with declaration item 3 for INV2.
        Assert.Equal({"N9E1a"}, Column(InvoiceBus.SearchAllExport(3, 7, 2031, ""), "ExportDetailID"))
        Assert.Empty(Column(InvoiceBus.SearchAllExport(3, 7, 2031, "Hoa")))
        Invoice_expdtBus.AddNew(New Invoice_expdtEntity With {.InvoiceID = "INV2", .ExportDetailID = "N9E1b"})
        Assert.True(Invoice_expdtBus.isExist("INV2", "N9E1b"))
        ' A period that starts and ends on INV2's own day still finds both of its links.
        Assert.Equal(2, Invoice_expdtBus.ListInTimePeriod(#7/20/2031#, #7/20/2031#).Rows.Count)
        ' Afterwards no link between N9E1's lines and INV2 is left, neither N9E1a nor the N9E1b
        ' added above.
        Assert.Equal(1, GlobalBus.DeleteInvoiceExportDetailByExportID("N9E1", "INV2"))
        Assert.Empty(Column(Invoice_expdtBus.ListDataByInvoiceID("INV2"), "ExportDetailID"))
    End Sub

    <Fact>
    Public Sub FreeInvoicesTheirLinesAndWhatVouchersSettledOnThem()
        FreeInvoiceBus.AddNew(New FreeInvoiceEntity With {.ID = "F1", .InvoiceNumber = "0000201", .[Date] = #7/10/2031#})
        FreeInvoiceBus.AddNew(New FreeInvoiceEntity With {.ID = "F2", .InvoiceNumber = "0000202", .[Date] = #7/25/2031#})
        FreeInvoiceBus.AddNew(New FreeInvoiceEntity With {.ID = "F3", .InvoiceNumber = "0000203", .[Date] = #8/1/2031#})
        FreeInvoiceDetailBus.AddNew(New FreeInvoiceDetailEntity With {.ID = "F1a", .FreeInvoiceID = "F1", .Amount = 100, .TaxAmount = 10})
        FreeInvoiceDetailBus.AddNew(New FreeInvoiceDetailEntity With {.ID = "F1b", .FreeInvoiceID = "F1", .Amount = 50, .TaxAmount = 5})
        FreeInvoiceDetailBus.AddNew(New FreeInvoiceDetailEntity With {.ID = "F2a", .FreeInvoiceID = "F2", .Amount = 70})
        FreeInvoiceBus.UpdateStatus("F2", 0)
        ' The month list still holds F2 after its status is set to 0.
        Assert.Equal({"F1", "F2"}, IDs(FreeInvoiceBus.ListByMonth_Year(7, 2031)))
        ' Both bounds are inclusive: F2 lies on the start and F3 on the end.
        Assert.Equal({"F2", "F3"}, Column(FreeInvoiceBus.ListInTimePeriod(#7/25/2031#, #8/1/2031#)))
        ' One row of 165 is F1's amounts 100 and 50 plus taxes 10 and 5; F2's 70 would make 235,
        ' so the inactive F2 is not counted.
        Assert.Equal({"165"}, Column(FreeInvoiceBus.SearchByMonth_Year(7, 2031), "TotalAmount"))
        Assert.Equal({"F1", "F3"}, Column(FreeInvoiceBus.ListActive()))
        Assert.Equal({"F1a", "F1b"}, Column(FreeInvoiceDetailBus.ListByFreeInvoiceID("F1")))
        ' The details carry no date of their own; F2a is expected because its invoice F2 lies in
        ' the period.
        Assert.Equal({"F2a"}, Column(FreeInvoiceDetailBus.ListInTimePeriod(#7/20/2031#, #7/31/2031#)))
        ' A receipt settles 60 and 40 of F1 from customer K91; a receipt no longer active settles nothing.
        OtherTransBus.AddNew(New OtherTransEntity With {.ID = "N9T1", .TransTypeID = 1, .Number = "N9-PT1", .[Date] = #7/28/2031#})
        OtherTransBus.AddNew(New OtherTransEntity With {.ID = "N9T2", .TransTypeID = 1, .Number = "N9-PT2", .[Date] = #7/29/2031#, .Status = 0})
        For Each l As Object() In {({"N9T1a", "N9T1", 60}), ({"N9T1b", "N9T1", 40}), ({"N9T2a", "N9T2", 30})}
            OtherTransDetailBus.AddNew(New OtherTransDetailEntity With {.ID = l(0), .OtherTransID = l(1), .Amount = l(2),
                                       .DebitAccount = "1111", .CreditAccount = "131", .CreditDetail1 = "K91", .RefID = "F1"})
        Next
        ' 60 plus 40 from N9T1 make 100; counting N9T2's 30 as well would give 130.
        Assert.Equal(100.0, FreeInvoiceDetailBus.GetSumCreditAmount("F1", "131", "K91", Nothing))
        ' The debit side on account 1111 gives the same 100.
        Assert.Equal(100.0, FreeInvoiceDetailBus.GetSumDebitAmount("F1", "1111", Nothing, Nothing))
        ' No settlement comes from K92, so the sum is 0.
        Assert.Equal(0.0, FreeInvoiceDetailBus.GetSumCreditAmount("F1", "131", "K92", Nothing))
        ' Deleting F1 also removes its lines F1a and F1b.
        FreeInvoiceBus.Delete(New FreeInvoiceEntity With {.ID = "F1"})
        Assert.Equal({"F2a"}, Column(FreeInvoiceDetailBus.GetListTable()))
    End Sub
End Class
