''' <summary>
''' Tests product sheets and their lines against three March 2024 sheets of user U1: two with sign A
''' and one with sign B. Only PS1 and PS2 have lines, and PS2 mixes employees E1 and E2. The
''' constructor empties both tables and reseeds them through the Sheet and Line helpers before each
''' test, so every test reads the same data.
''' </summary>
Public Class ProductSheetTests
    Public Sub New()
        Database.Empty("ProductSheet", "ProductSheetDetail")
        Sheet("PS1", "001.0324", #3/4/2024#, "A")
        Sheet("PS2", "002.0324", #3/8/2024#, "A")
        Sheet("PS3", "001.0324B", #3/8/2024#, "B")
        Line("L1", "PS1", "E1", 5, 50)
        Line("L2", "PS2", "E1", 3, 30)
        Line("L3", "PS2", "E1", 2, 40)
        Line("L4", "PS2", "E2", 4, 40)
    End Sub

    Private Shared Sub Sheet(ByVal id As String, ByVal number As String, ByVal day As Date, ByVal sign As String)
        ProductSheetBus.AddNew(New ProductSheetEntity With {.ID = id, .Number = number, .[Date] = day, .Sign = sign, .UserID = "U1"})
    End Sub

    Private Shared Sub Line(ByVal id As String, ByVal sheet As String, ByVal employee As String, ByVal quantity As Double, ByVal amount As Double)
        ProductSheetDetailBus.AddNew(New ProductSheetDetailEntity With {.ID = id, .ProductSheetID = sheet, .EmployeeID = employee,
                                     .ProductID = "P1", .Quantity = quantity, .Price = 10, .Amount = amount})
    End Sub

    <Fact>
    Public Sub SheetsAreListedByMonthAndUser()
        Assert.Equal(3, ProductSheetBus.ListByMonth_Year(3, 2024, "U1").Count)
        Assert.Empty(ProductSheetBus.ListByMonth_Year(3, 2024, "U2"))
        ' Only PS2 and PS3 fall on 8 March; PS1, dated the 4th, is left out.
        Assert.Equal(2, ProductSheetBus.SearchByDate(3, 2024, #3/8/2024#).Rows.Count)
        ProductSheetBus.UpdateStatus("PS1", 0)
        Assert.Equal(0, CInt(ProductSheetBus.GetItemByKey("PS1").Status))
    End Sub

    <Fact>
    Public Sub NumberAndDateChecksAndTheNewNumber()
        ' Sign A already has 001 and 002 in March 2024, so the next number is 003. PS3's
        ' "001.0324B" under sign B does not count.
        Assert.Equal("003.0324", ProductSheetBus.GetNewNumberProductSheet(3, 2024, "A"))
        Assert.True(ProductSheetBus.IsExistNumber("002.0324"))
        Assert.False(ProductSheetBus.IsExistNumber("003.0324"))
        Assert.False(ProductSheetBus.IsExistDate(Nothing, #3/8/2024#, "A"))
        Assert.True(ProductSheetBus.IsExistDate("PS2", #3/8/2024#, "A"))
        Assert.True(ProductSheetBus.IsExistDate(Nothing, #3/9/2024#, "A"))
    End Sub

    <Fact>
    Public Sub LinesAreTotalledByEmployee()
        Dim totals As DataTable = ProductSheetDetailBus.ListByProductSheetID_GroupBy("PS2")
        Assert.Equal({"E1", "E2"}, totals.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("EmployeeID"))).ToArray())
        ' E1's two lines on PS2 total 30 + 40 = 70, and E1 comes before E2.
        Assert.Equal(70.0, CDbl(totals.Rows(0)("Amount")))
        Assert.Equal(2, ProductSheetDetailBus.ListByProductSheetID_EmployeeID("PS2", "E1").Rows.Count)
        ' A new sheet starts from the lines of the user's latest sheet, with no quantity.
        Dim template As DataTable = ProductSheetDetailBus.ListForNewProductSheet("U1")
        ' The three rows match PS2's three lines; PS3, dated the same day, has no lines.
        Assert.Equal(3, template.Rows.Count)
        Assert.Equal(0.0, CDbl(template.Rows(0)("Quantity")))
    End Sub

    <Fact>
    Public Sub DeletingASheetTakesItsLines()
        ProductSheetBus.Delete(New ProductSheetEntity With {.ID = "PS2"})
        ' Deleting PS2 also removes its lines L2 to L4, leaving only PS1's L1.
        Assert.False(ProductSheetBus.isExist("PS2"))
        Assert.Equal({"L1"}, ProductSheetDetailBus.GetListArr().Cast(Of ProductSheetDetailEntity)().Select(Function(d) d.ID).ToArray())
    End Sub
End Class
