''' <summary>
''' Voucher history, recovery and renumbering. March 2037 holds receipts H1 (two lines) and H2,
''' expense H3 and stock transfer S1, all written through their Bus classes, so the log starts with
''' their inserts.
''' </summary>
Public Class HistoryVoucherTests
    ''' <summary>
    ''' The list covers the live, deleted and history tables, so each test starts with only the rows
    ''' the setup writes. The Deleted_ tables of purchases, sales and other vouchers are emptied
    ''' too, so the recovery lists can hold only what a test deletes here.
    ''' </summary>
    Public Sub New()
        Database.Empty("OtherTransDetail", "OtherTrans", "StockTransferDetail", "StockTransfer", "Deleted_OtherTransDetail",
                       "Deleted_OtherTrans", "Deleted_StockTransferDetail", "Deleted_StockTransfer", "Deleted_Import",
                       "Deleted_A1_Export", "Deleted_InnerImExport", "Deleted_Table_Sys_SaleReturn", "Deleted_OffBalanceItem",
                       "VoucherHistory")
        ' H1 and H2 share type 1 and H3 has type 2, which is what splits them between the receipt
        ' and expense lists below.
        Voucher("H1", 1, "0001/0337", #3/10/2037#, "H1a", "H1b")
        Voucher("H2", 1, "0002/0337", #3/20/2037#, "H2a")
        Voucher("H3", 2, "0005/0337", #3/5/2037#)
        StockTransferBus.AddNew(New StockTransferEntity With {.ID = "S1", .Number = "0001CK0337", .[Date] = #3/12/2037#})
        StockTransferDetailBus.AddNew(New StockTransferDetailEntity With {.ID = "S1a", .StockTransferID = "S1", .Quantity = 2})
    End Sub

    ''' <summary>
    ''' Writes a voucher header and then each named line with an amount of 100, through the same Bus
    ''' classes the application uses.
    ''' </summary>
    Private Shared Sub Voucher(ByVal id As String, ByVal type As Integer, ByVal number As String, ByVal day As Date,
                               ByVal ParamArray lines() As String)
        OtherTransBus.AddNew(New OtherTransEntity With {.ID = id, .TransTypeID = type, .Number = number, .[Date] = day})
        For Each line As String In lines
            OtherTransDetailBus.AddNew(New OtherTransDetailEntity With {.ID = line, .OtherTransID = id, .Amount = 100})
        Next
    End Sub

    ''' <summary>
    ''' Joins one column of every row with commas in the table's row order, so one assertion checks
    ''' both the values and their order; a DBNull in the column would fail the CStr conversion.
    ''' </summary>
    Private Shared Function Column(ByVal table As DataTable, ByVal name As String) As String
        Return String.Join(",", table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(name))))
    End Function

    <Fact>
    Public Sub TheLogShowsEachWriteOfTheMonthAndEachChangeOfAVoucher()
        OtherTransBus.Update(New OtherTransEntity With {.ID = "H1", .TransTypeID = 1, .Number = "0001/0337", .[Date] = #3/10/2037#,
                             .Description = "Changed"})
        OtherTransBus.Delete(New OtherTransEntity With {.ID = "H2"})
        ' Six rows are the four header inserts of H1, H2, H3 and S1 plus the update and the
        ' delete, so line inserts such as H1a or S1a are expected to add no rows of their own.
        Assert.Equal(6, HistoryVoucherBus.ListAll(3, 2037).Rows.Count)
        Assert.Equal(0, HistoryVoucherBus.ListAll(4, 2037).Rows.Count)
        Dim receipts As DataTable = HistoryVoucherBus.ListReceipt(1, 3, 2037)
        ' Rows come in write order: both inserts from the setup, then the update of H1 and the
        ' delete of H2; H3 is left out because its type is 2.
        Assert.Equal("H1,H2,H1,H2", Column(receipts, "RootID"))
        Assert.Equal("Insert,Insert,Update,Delete", Column(receipts, "Action"))
        Assert.Equal("H3", Column(HistoryVoucherBus.ListExpense(2, 3, 2037), "RootID"))
        Assert.Equal("S1", Column(HistoryVoucherBus.ListStockTransfer(3, 2037), "RootID"))
        Dim changes As DataTable = HistoryVoucherBus.ListVoucherModifyByRootID_TableName("H1", "OtherTrans")
        Assert.Equal("Insert,Update", Column(changes, "Action"))
        ' Row 1 is the update, and it is expected to carry the header's values as that update
        ' wrote them.
        Assert.Equal("Changed", changes.Rows(1)("Description"))
    End Sub

    <Fact>
    Public Sub ADeletedVoucherComesBackWithTheLinesItWasDeletedWith()
        ' An edit replaces line H1b by H1c; the voucher is then deleted with H1a and H1c.
        OtherTransDetailBus.Delete(New OtherTransDetailEntity With {.ID = "H1b"})
        ' H1c, not the earlier H1b, is among the live lines when H1 is deleted, so the recovery
        ' must bring back H1c.
        OtherTransDetailBus.AddNew(New OtherTransDetailEntity With {.ID = "H1c", .OtherTransID = "H1", .Amount = 50})
        OtherTransBus.Delete(New OtherTransEntity With {.ID = "H1"})
        OtherTransBus.Delete(New OtherTransEntity With {.ID = "H2"})
        StockTransferBus.Delete(New StockTransferEntity With {.ID = "S1"})
        Assert.Equal("H1,H2", Column(RecoverVoucherDeletedBus.ListReceipt(1, 3, 2037), "ID"))
        ' The order H1, S1, H2 follows the vouchers' dates rather than the order of deletion,
        ' which deleted H2 before S1.
        Assert.Equal("OtherTrans,StockTransfer,OtherTrans", Column(RecoverVoucherDeletedBus.ListAll(3, 2037), "TableName"))

        Assert.Equal(1, RecoverVoucherDeletedBus.RecoverVoucherByID_tableName("H1", "OtherTrans"))
        RecoverVoucherDeletedBus.RecoverVoucherByID_tableName("S1", "StockTransfer")
        Assert.Equal("0001/0337", OtherTransBus.GetItemByKey("H1").Number)
        ' H1b was deleted on its own before the header, so it is not among the lines brought back.
        Assert.Equal("H1a,H1c", Column(OtherTransDetailBus.ListByOtherTransID("H1"), "ID"))
        Assert.Equal("S1a", Column(StockTransferDetailBus.ListByStockTransferID("S1"), "ID"))
        ' Each recovered voucher leaves the deleted list, so only H2 stays.
        Assert.Equal("H2", Column(RecoverVoucherDeletedBus.ListAll(3, 2037), "ID"))
        Dim changes As DataTable = HistoryVoucherBus.ListVoucherModifyByRootID_TableName("H1", "OtherTrans")
        ' The line edit before the delete adds nothing to H1's own history; only the header's
        ' insert, delete and recovery show.
        Assert.Equal("Insert,Delete,Recover", Column(changes, "Action"))
        ' A voucher that is not among the deleted ones is left as it is.
        RecoverVoucherDeletedBus.RecoverVoucherByID_tableName("H1", "OtherTrans")
        ' The second call is expected to leave exactly the two restored lines, without adding them
        ' again.
        Assert.Equal(2, OtherTransDetailBus.ListByOtherTransID("H1").Rows.Count)
    End Sub

    <Fact>
    Public Sub RenumberingPutsTheVouchersOfTheMonthInDateOrder()
        ' H4 is dated before H1 but numbered 0003, and H5 lies in the next month, so renumbering
        ' must move H4 first and leave H5 alone.
        Voucher("H4", 1, "0003/0337", #3/1/2037#)
        Voucher("H5", 1, "0009/0437", #4/1/2037#)
        ' O1 and O2 are type 9 and numbered against their date order, so renumbering must swap
        ' them.
        Voucher("O1", 9, "0002/0337", #3/3/2037#)
        Voucher("O2", 9, "0001/0337", #3/25/2037#)
        StockTransferBus.AddNew(New StockTransferEntity With {.ID = "S2", .Number = "0002CK0337", .[Date] = #3/2/2037#})
        SortVoucherNumberBus.SortReceipt(3, 2037)
        SortVoucherNumberBus.SortOthers(3, 2037)
        SortVoucherNumberBus.SortStockTransfer(3, 2037)
        SortVoucherNumberOtherTransBus.SortVoucherNumberOtherTrans(3, 2037, 2)
        Dim numbers = From id In {"H4", "H1", "H2", "H5", "H3", "O1", "O2"} Select OtherTransBus.GetItemByKey(id).Number
        ' H4, H1 and H2 become 0001 to 0003 by date; H5 keeps its number; H3, alone of type 2,
        ' drops from 0005 to 0001; O1 and O2 swap. The suffix of each number is kept.
        Assert.Equal("0001/0337,0002/0337,0003/0337,0009/0437,0001/0337,0001/0337,0002/0337", String.Join(",", numbers))
        ' S2 is dated before S1, so the two transfers trade numbers.
        Assert.Equal("0001CK0337", StockTransferBus.GetItemByKey("S2").Number)
        Assert.Equal("0002CK0337", StockTransferBus.GetItemByKey("S1").Number)
    End Sub
End Class
