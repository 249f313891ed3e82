''' <summary>
''' Checks time sheets and their employee lines. The constructor empties the sheet, line and
''' employee tables and adds four sheets without IDs: three of sign CC in March and April 2024 and
''' one TC in March. Because those sheets have no set IDs, the tests find them again by number
''' through the Sheet helper. Numbers are a three-digit counter, a dash, the month and a two-digit
''' year. The tests check how new numbers continue that counter per month and sign, how listings and
''' searches stay within a period, and how lines follow their sheet.
''' </summary>
Public Class TimeSheetTests
    Public Sub New()
        Database.Empty("TimeSheet", "TimeSheetDetail", "Employee")
        TimeSheetBus.AddNew(New TimeSheetEntity With {.Number = "041-0324", .Date = #3/10/2024#, .Sign = "CC", .Description = "First half"})
        TimeSheetBus.AddNew(New TimeSheetEntity With {.Number = "042-0324", .Date = #3/25/2024#, .Sign = "CC", .Description = "Second half"})
        TimeSheetBus.AddNew(New TimeSheetEntity With {.Number = "001-0424", .Date = #4/5/2024#, .Sign = "CC"})
        TimeSheetBus.AddNew(New TimeSheetEntity With {.Number = "007-0324", .Date = #3/10/2024#, .Sign = "TC"})
    End Sub

    Private Shared Function Sheet(ByVal number As String) As TimeSheetEntity
        ' Single fails when no sheet or several sheets carry the number, so seeded numbers must
        ' stay unique.
        Return TimeSheetBus.GetListArr().Cast(Of TimeSheetEntity)().Single(Function(t) t.Number = number)
    End Function

    Private Shared Function Numbers(ByVal table As DataTable) As String()
        Return table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Number"))).ToArray()
    End Function

    <Fact>
    Public Sub TimeSheetsAreWrittenAndListedByPeriod()
        Dim second As TimeSheetEntity = Sheet("042-0324")
        Assert.Equal("Second half", TimeSheetBus.GetItemByKey(second.ID).Description)
        second.Date = #3/26/2024#
        TimeSheetBus.Update(second)
        TimeSheetBus.UpdateStatus(second.ID, 1)
        ' Save of a sheet with no ID inserts it, bringing 2024 to five sheets.
        TimeSheetBus.Save(New TimeSheetEntity With {.Number = "001-0524", .Date = #5/2/2024#, .Sign = "CC"})
        Dim read As TimeSheetEntity = TimeSheetBus.GetItemByKey(second.ID)
        Assert.Equal(#3/26/2024#, read.Date)
        Assert.Equal(1, CInt(read.Status))
        ' Both signs are listed for March, in ascending number.
        Assert.Equal({"007-0324", "041-0324", "042-0324"}, TimeSheetBus.ListByMonth_Year(3, 2024, "u1").Cast(Of TimeSheetEntity)().Select(Function(t) t.Number).ToArray())
        ' From 11 March to 30 April this gives sheet 042, now dated 26 March, and the 5 April
        ' sheet; the 10 March sheets fall before the start and the May sheet after the end.
        Assert.Equal({"042-0324", "001-0424"}, Numbers(TimeSheetBus.ListInTimePeriod(#3/11/2024#, #4/30/2024#)))
        Assert.Equal(5, TimeSheetBus.ListByYear(2024).Rows.Count)
        Assert.Equal("TimeSheet", TimeSheetBus.GetListTable().TableName)
        Assert.True(TimeSheetBus.isExist(second.ID))
        TimeSheetBus.Delete(second)
        Assert.False(TimeSheetBus.isExist(second.ID))
        Assert.Null(TimeSheetBus.GetItemByKey(second.ID))
    End Sub

    <Fact>
    Public Sub NewNumbersCountOnWithinTheMonthAndTheSign()
        ' The next number is the highest counter for that month and sign plus one: CC in March has
        ' 041 and 042, so 043; TC has 007, so 008; CC in April has 001, so 002; March 2025 has
        ' none, so 001.
        Assert.Equal("043-0324", TimeSheetBus.GetNewNumberTimeSheet(3, 2024, "CC"))
        Assert.Equal("008-0324", TimeSheetBus.GetNewNumberTimeSheet(3, 2024, "TC"))
        Assert.Equal("002-0424", TimeSheetBus.GetNewNumberTimeSheet(4, 2024, "CC"))
        Assert.Equal("001-0325", TimeSheetBus.GetNewNumberTimeSheet(3, 2025, "CC"))
    End Sub

    <Fact>
    Public Sub NumberAndDateChecks()
        Dim first As TimeSheetEntity = Sheet("041-0324")
        Assert.True(TimeSheetBus.IsExistNumber("041-0324"))
        Assert.False(TimeSheetBus.IsExistNumber("043-0324"))
        ' True when no other time sheet of the sign is dated that day.
        Assert.True(TimeSheetBus.IsExistDate(first.ID, #3/10/2024#, "CC"))
        ' With no ID to set aside, sheet 041 counts as another CC sheet on 10 March, so the result
        ' is False.
        Assert.False(TimeSheetBus.IsExistDate(Nothing, #3/10/2024#, "CC"))
        ' Sheet 007 is a TC sheet on 10 March and is not the one whose ID is passed, so the result
        ' is False.
        Assert.False(TimeSheetBus.IsExistDate(Sheet("042-0324").ID, #3/10/2024#, "TC"))
        Assert.True(TimeSheetBus.IsExistDate(Nothing, #3/11/2024#, "CC"))
    End Sub

    <Fact>
    Public Sub SearchesStayInTheMonth()
        ' Sheet 001-0424 also contains 04 but is dated April, so the month bound leaves it out.
        Assert.Equal({"041-0324", "042-0324"}, Numbers(TimeSheetBus.SearchByNumber(3, 2024, "04")))
        Assert.Equal({"007-0324", "041-0324"}, Numbers(TimeSheetBus.SearchByDate(3, 2024, #3/10/2024#)))
        ' The lower-case query still finds Second half.
        Assert.Equal({"042-0324"}, Numbers(TimeSheetBus.SearchAll(3, 2024, "second")))
        Assert.Empty(Numbers(TimeSheetBus.SearchAll(4, 2024, "half")))
    End Sub

    <Fact>
    Public Sub LinesGoWithTheirTimeSheet()
        Database.Execute("INSERT INTO Employee (ID, Name) VALUES ('E1', 'An'), ('E2', 'Binh')")
        ' Lists one row per employee for a new sheet, in EmployeeID order.
        Assert.Equal({"E1", "E2"}, TimeSheetDetailBus.ListForNewTimeSheet("u1").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("EmployeeID"))).ToArray())
        Dim first As String = Sheet("041-0324").ID
        Dim april As String = Sheet("001-0424").ID
        TimeSheetDetailBus.AddNew(New TimeSheetDetailEntity With {.TimeSheetID = first, .EmployeeID = "E1", .WorkDays = 10})
        TimeSheetDetailBus.AddNew(New TimeSheetDetailEntity With {.TimeSheetID = first, .EmployeeID = "E2", .WorkDays = 9})
        TimeSheetDetailBus.AddNew(New TimeSheetDetailEntity With {.TimeSheetID = april, .EmployeeID = "E1", .WorkDays = 4})
        Dim lines As DataTable = TimeSheetDetailBus.ListByTimeSheetID(first)
        ' Lines come with the employee name joined from Employee.
        Assert.Equal({"An", "Binh"}, lines.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("EmployeeName"))).ToArray())
        Dim line As TimeSheetDetailEntity = TimeSheetDetailBus.GetItemByKey(CStr(lines.Rows(1)("ID")))
        line.LeaveDays = 1
        TimeSheetDetailBus.Update(line)
        TimeSheetDetailBus.Save(New TimeSheetDetailEntity With {.TimeSheetID = april, .EmployeeID = "E2", .WorkDays = 3})
        Assert.Equal(1.0, TimeSheetDetailBus.GetItemByKey(line.ID).LeaveDays)
        ' The period applies to the sheet date, so only the two lines of the 10 March sheet are
        ' returned.
        Assert.Equal({10.0, 9.0}, TimeSheetDetailBus.ListInTimePeriod(#3/1/2024#, #3/31/2024#).Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r("WorkDays"))).ToArray())
        Assert.Equal(4, TimeSheetDetailBus.GetListArr().Count)
        TimeSheetDetailBus.Delete(line)
        Assert.False(TimeSheetDetailBus.isExist(line.ID))
        TimeSheetBus.Delete(New TimeSheetEntity With {.ID = april})
        ' Of the four lines, the E2 March line was deleted and the two April lines went with their
        ' sheet, leaving one.
        Assert.Equal(1, TimeSheetDetailBus.GetListTable().Rows.Count)
    End Sub
End Class
