''' <summary>
''' Tests payroll, holiday pay and Tet bonus against a fixture of two salary types, two deductions
''' totalling 10 percent and three employees, rebuilt before every test. Each kind of record follows
''' the same flow. A ListNew call proposes rows computed from the employees of one salary type
''' together with time sheets or seniority rewards. The rows are stored through AddNew, and asking
''' again for the same period proposes nothing. The tests also check status updates limited to one
''' period and salary type, plus the usual write, read and delete calls. Time sheets are added
''' through a helper that finds each new sheet's ID by its number.
''' </summary>
Public Class PayrollTests
    ''' <summary>
    ''' A new instance per test means every test starts from these two salary types, two deductions
    ''' and three employees. Time sheets, payroll rows and bonus tables start out emptied.
    ''' </summary>
    Public Sub New()
        Database.Empty("Employee", "Table_Sys_SalaryType", "Deduction", "TimeSheet", "TimeSheetDetail", "Payroll",
                       "PayVacation", "TetBonus", "NewYearReward", "Seniorities", "`Position`")
        ' WorkDays is the divisor for a day's pay: under type 1's 20 days, a basic salary of
        ' 2,000,000 is worth 100,000 a day.
        SalaryTypeBus.AddNew(New SalaryTypeEntity With {.ID = 1, .Name = "Office", .WorkDays = 20})
        SalaryTypeBus.AddNew(New SalaryTypeEntity With {.ID = 2, .Name = "Workshop", .WorkDays = 26})
        ' Rates 8 and 2 add up to the 10 percent taken from gross pay.
        DeductionBus.AddNew(New DeductionEntity With {.ID = 1, .Name = "Social insurance", .Rate = 8})
        DeductionBus.AddNew(New DeductionEntity With {.ID = 2, .Name = "Health insurance", .Rate = 2})
        ' Employees go in through SQL with position, salary type, basic salary and start date. E1
        ' and E2 are salary type 1 and E3 is type 2. The start dates drive seniority in the Tet
        ' bonus test.
        Database.Execute("INSERT INTO Employee (ID, Name, PositionID, SalaryTypeID, BasicSalary, StartDate) VALUES " &
                         "('E1', 'An', 'P1', 1, 2000000, '2015-03-01'), ('E2', 'Binh', 'P2', 1, 3000000, '2023-06-01'), " &
                         "('E3', 'Chi', 'P1', 2, 2600000, '2010-01-01')")
    End Sub

    ' A time sheet of the date with the lines (employee, days worked, leave days).
    Private Shared Sub AddTimeSheet(ByVal number As String, ByVal [date] As Date, ParamArray lines() As Object)
        TimeSheetBus.AddNew(New TimeSheetEntity With {.Number = number, .Date = [date], .Sign = "CC"})
        ' AddNew does not hand back the sheet's ID, so the sheet is found again by its number.
        ' Single throws if a test reuses a number or the sheet is missing.
        Dim id As String = TimeSheetBus.GetListArr().Cast(Of TimeSheetEntity)().Single(Function(t) t.Number = number).ID
        ' The remaining arguments are read in threes: employee, work days, leave days. A count not
        ' divisible by three fails with an index error.
        For i As Integer = 0 To lines.Length - 1 Step 3
            TimeSheetDetailBus.AddNew(New TimeSheetDetailEntity With {.TimeSheetID = id, .EmployeeID = lines(i), .WorkDays = lines(i + 1), .LeaveDays = lines(i + 2)})
        Next
    End Sub

    <Fact>
    Public Sub ANewPayrollIsMadeFromTheEmployeesOfTheSalaryTypeAndTheMonthsTimeSheets()
        ' E3 works under salary type 2 and is left out of a type 1 payroll. The April sheet lies
        ' outside month 3.
        AddTimeSheet("001-0324", #3/31/2024#, "E1", 20, 0, "E2", 10, 2, "E3", 26, 0)
        AddTimeSheet("001-0424", #4/30/2024#, "E1", 15, 0)
        ' Arguments are month, year, salary type and user ID; the user is recorded on each
        ' proposed row.
        Dim fresh As DataTable = PayrollBus.ListNewPayroll(3, 2024, 1, "u1")
        Assert.Equal({"E1", "E2"}, fresh.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("EmployeeID"))).ToArray())
        ' 2,000,000 for 20 of 20 days less 10%; 3,000,000 for 10 of 20 days less 10%; April's
        ' sheet is not counted.
        Assert.Equal({1800000.0, 1350000.0}, fresh.Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r("Amount"))).ToArray())
        ' Each proposed row becomes an entity and is stored.
        For Each row As DataRow In fresh.Rows
            PayrollBus.AddNew(New PayrollEntity(row))
        Next
        ' Once the month's rows exist, no employee is proposed again.
        Assert.Equal(0, PayrollBus.ListNewPayroll(3, 2024, 1, "u1").Rows.Count)
        Assert.Equal(2, PayrollBus.ListByMonth_Year_SalaryTypeID(3, 2024, 1, "u1").Rows.Count)
        Dim e2 As PayrollEntity = PayrollBus.GetItemByEmployeeID_month_year("E2", 3, 2024)
        Assert.Equal(10.0, e2.WorkDays)
        ' E2's gross is 3,000,000 × 10 / 20 = 1,500,000, and 10 percent of it, 150,000, is the
        ' deduction.
        Assert.Equal(150000.0, e2.Deduction)
        Assert.Equal("u1", e2.UserID)
    End Sub

    <Fact>
    Public Sub StatusUpdatesChangeOnlyThePeriodAndSalaryTypeGiven()
        PayrollBus.AddNew(New PayrollEntity With {.EmployeeID = "E1", .Month = 3, .Year = 2024, .SalaryTypeID = 1})
        PayrollBus.AddNew(New PayrollEntity With {.EmployeeID = "E2", .Month = 3, .Year = 2024, .SalaryTypeID = 1})
        PayrollBus.AddNew(New PayrollEntity With {.EmployeeID = "E1", .Month = 4, .Year = 2024, .SalaryTypeID = 1})
        PayrollBus.AddNew(New PayrollEntity With {.EmployeeID = "E3", .Month = 3, .Year = 2024, .SalaryTypeID = 2})
        ' Sets status 2 and user "u2" only on salary type 1's rows for month 3. E3's type 2 row
        ' and E1's month 4 row stay at 0 with no user.
        PayrollBus.UpdateStatusByMonth_Year_SalaryTypeID(3, 2024, 1, 2, "u2")
        Dim statuses = PayrollBus.GetListArr().Cast(Of PayrollEntity)().Select(Function(p) p.EmployeeID & p.Month & ":" & p.Status & p.UserID).ToArray()
        ' The expected order puts E3's month 3 row before E1's month 4 row, although E3's row was
        ' added later.
        Assert.Equal({"E13:2u2", "E23:2u2", "E33:0", "E14:0"}, statuses)

        PayVacationBus.AddNew(New PayVacationEntity With {.EmployeeID = "E1", .Year = 2024, .SalaryTypeID = 1})
        PayVacationBus.AddNew(New PayVacationEntity With {.EmployeeID = "E1", .Year = 2023, .SalaryTypeID = 1})
        PayVacationBus.AddNew(New PayVacationEntity With {.EmployeeID = "E3", .Year = 2024, .SalaryTypeID = 2})
        ' Arguments are year, salary type and status, so only E1's 2024 row changes.
        PayVacationBus.UpdateStatusByYear_SalaryTypeID(2024, 1, 1)
        Assert.Equal({"E12023:0", "E12024:1", "E32024:0"}, PayVacationBus.GetListArr().Cast(Of PayVacationEntity)().Select(Function(v) v.EmployeeID & v.Year & ":" & v.Status).ToArray())

        TetBonusBus.AddNew(New TetBonusEntity With {.EmployeeID = "E1", .Year = 2024, .SalaryTypeID = 1})
        TetBonusBus.AddNew(New TetBonusEntity With {.EmployeeID = "E1", .Year = 2023, .SalaryTypeID = 1})
        TetBonusBus.AddNew(New TetBonusEntity With {.EmployeeID = "E3", .Year = 2024, .SalaryTypeID = 2})
        TetBonusBus.UpdateStatusByYear_SalaryTypeID(2024, 1, 1)
        Assert.Equal({"E12023:0", "E12024:1", "E32024:0"}, TetBonusBus.GetListArr().Cast(Of TetBonusEntity)().Select(Function(v) v.EmployeeID & v.Year & ":" & v.Status).ToArray())
    End Sub

    <Fact>
    Public Sub PayrollRowsAreWrittenAndReadBack()
        ' IDs are assigned on insert, so the row is read back by employee, month and year to learn
        ' E1's ID.
        PayrollBus.AddNew(New PayrollEntity With {.EmployeeID = "E1", .Month = 3, .Year = 2024, .SalaryTypeID = 1, .Amount = 100})
        PayrollBus.AddNew(New PayrollEntity With {.EmployeeID = "E2", .Month = 3, .Year = 2024, .SalaryTypeID = 1, .Amount = 200})
        Dim e1 As PayrollEntity = PayrollBus.GetItemByEmployeeID_month_year("E1", 3, 2024)
        Assert.Equal(100.0, PayrollBus.GetItemByKey(e1.ID).Amount)
        e1.Amount = 150
        PayrollBus.Update(e1)
        ' With no ID given, the row to change is found by employee, month and year.
        PayrollBus.UpdateForEmployee(New PayrollEntity With {.EmployeeID = "E2", .Month = 3, .Year = 2024, .SalaryTypeID = 1, .Amount = 250})
        PayrollBus.Save(New PayrollEntity With {.EmployeeID = "E3", .Month = 3, .Year = 2024, .SalaryTypeID = 2, .Amount = 300})
        Assert.Equal({150.0, 250.0, 300.0}, PayrollBus.GetListArr().Cast(Of PayrollEntity)().Select(Function(p) p.Amount).ToArray())
        ' After deletion, neither the ID nor the employee and month find the row.
        PayrollBus.Delete(e1)
        Assert.Equal("Payroll", PayrollBus.GetListTable().TableName)
        Assert.Equal(2, PayrollBus.GetListHash().Count)
        Assert.Null(PayrollBus.GetItemByKey(e1.ID))
        Assert.Null(PayrollBus.GetItemByEmployeeID_month_year("E1", 3, 2024))
    End Sub

    <Fact>
    Public Sub HolidayPayIsMadeFromTheLeaveDaysOfTheYear()
        ' Leave days of the year are summed per employee. E2 has 2 + 1 days in 2024, and the 5
        ' days on the 2023 sheet are left out.
        AddTimeSheet("001-0324", #3/31/2024#, "E1", 20, 0, "E2", 10, 2)
        AddTimeSheet("002-0324", #3/15/2024#, "E2", 0, 1)
        AddTimeSheet("001-1223", #12/31/2023#, "E2", 0, 5)
        ' Arguments are year and salary type. E1 is proposed with 0 days, and E3 is left out by
        ' its type.
        Dim fresh As DataTable = PayVacationBus.ListNewPayVacation(2024, 1)
        Assert.Equal("PayVacation", fresh.TableName)
        ' E2: 3 leave days at 3,000,000 / 20 a day.
        Assert.Equal({"E1:0:0", "E2:3:450000"}, fresh.Rows.Cast(Of DataRow)().Select(Function(r) r("EmployeeID") & ":" & r("Days") & ":" & r("Amount")).ToArray())
        For Each row As DataRow In fresh.Rows
            PayVacationBus.AddNew(New PayVacationEntity(row))
        Next
        Assert.Equal(0, PayVacationBus.ListNewPayVacation(2024, 1).Rows.Count)
        ' The row is found by employee and year, since no ID is given.
        PayVacationBus.UpdateForEmployee(New PayVacationEntity With {.EmployeeID = "E1", .Year = 2024, .SalaryTypeID = 1, .Days = 1, .Amount = 100000})
        Assert.Equal(100000.0, PayVacationBus.GetItemByEmployeeID_year("E1", 2024).Amount)
        Assert.Equal(2, PayVacationBus.ListByYear_SalaryTypeID(2024, 1).Rows.Count)

        Dim e2 As PayVacationEntity = PayVacationBus.GetItemByEmployeeID_year("E2", 2024)
        e2.Amount = 1
        PayVacationBus.Update(e2)
        ' Save on E2's existing year and type replaces the amount rather than adding a row, as the
        ' reads after it show.
        PayVacationBus.Save(New PayVacationEntity With {.EmployeeID = "E2", .Year = 2024, .SalaryTypeID = 1, .Amount = 2})
        Assert.Equal(2.0, PayVacationBus.GetItemByKey(e2.ID).Amount)
        PayVacationBus.Delete(e2)
        Assert.Equal({"E1"}, PayVacationBus.GetListHash().Values.Cast(Of PayVacationEntity)().Select(Function(v) v.EmployeeID).ToArray())
        Assert.Equal(1, PayVacationBus.GetListTable().Rows.Count)
    End Sub

    <Fact>
    Public Sub TetBonusComesFromTheRewardOfThePositionAndTheSeniorityReached()
        ' Years is the seniority at which each band starts: 0 and 3.
        SenioritiesBus.AddNew(New SenioritiesEntity With {.ID = 1, .Name = "Under 3 years", .Years = 0})
        SenioritiesBus.AddNew(New SenioritiesEntity With {.ID = 2, .Name = "3 years and more", .Years = 3})
        ' P1 has a reward for each band, but P2 only for the band from 0 years, so E2 gets
        ' 400,000.
        NewYearRewardBus.AddNew(New NewYearRewardEntity With {.PositionID = "P1", .SeniorityID = 1, .Amount = 500000})
        NewYearRewardBus.AddNew(New NewYearRewardEntity With {.PositionID = "P1", .SeniorityID = 2, .Amount = 1000000})
        NewYearRewardBus.AddNew(New NewYearRewardEntity With {.PositionID = "P2", .SeniorityID = 1, .Amount = 400000})
        Database.Execute("INSERT INTO Employee (ID, Name, PositionID, SalaryTypeID, StartDate) VALUES ('E4', 'Dung', 'P1', 1, '2021-02-01')")
        ' At 31/1/2024 E4 has served 2 years 11 months, E1 8 years.
        Dim fresh As DataTable = TetBonusBus.ListNewTetBonus(#1/31/2024#, 1)
        Assert.Equal("TetBonus", fresh.TableName)
        ' E1 in P1 reaches the 3-year band and gets 1,000,000, while E4 in P1 stays in the first
        ' band with 500,000. The Year column comes from the date passed in.
        Assert.Equal({"E1:2024:1000000", "E2:2024:400000", "E4:2024:500000"}, fresh.Rows.Cast(Of DataRow)().Select(Function(r) r("EmployeeID") & ":" & r("Year") & ":" & r("Amount")).ToArray())
        For Each row As DataRow In fresh.Rows
            TetBonusBus.AddNew(New TetBonusEntity(row))
        Next
        ' A later day of the same year finds that year's rows already stored, so nothing is
        ' proposed. A day in the next year proposes the three employees again.
        Assert.Equal(0, TetBonusBus.ListNewTetBonus(#12/31/2024#, 1).Rows.Count)
        Assert.Equal(3, TetBonusBus.ListNewTetBonus(#1/31/2025#, 1).Rows.Count)
        ' UpdateForEmployee finds E2's row by employee and year.
        TetBonusBus.UpdateForEmployee(New TetBonusEntity With {.EmployeeID = "E2", .Year = 2024, .SalaryTypeID = 1, .Amount = 450000})
        Assert.Equal(450000.0, TetBonusBus.GetItemByEmployeeID_year("E2", 2024).Amount)
        Assert.Equal(3, TetBonusBus.ListByYear_SalaryTypeID(2024, 1).Rows.Count)

        Dim e4 As TetBonusEntity = TetBonusBus.GetItemByEmployeeID_year("E4", 2024)
        e4.Amount = 1
        TetBonusBus.Update(e4)
        ' Save for E1's existing year replaces its amount with 2. After E4 is deleted, the rows
        ' hold 2 and E2's 450,000.
        TetBonusBus.Save(New TetBonusEntity With {.EmployeeID = "E1", .Year = 2024, .SalaryTypeID = 1, .Amount = 2})
        Assert.Equal(1.0, TetBonusBus.GetItemByKey(e4.ID).Amount)
        TetBonusBus.Delete(e4)
        Assert.Equal({2.0, 450000.0}, TetBonusBus.GetListHash().Values.Cast(Of TetBonusEntity)().Select(Function(b) b.Amount).OrderBy(Function(a) a).ToArray())
        Assert.Equal(2, TetBonusBus.GetListTable().Rows.Count)
    End Sub
End Class
