''' <summary>
''' Checks each ReportManagement reader against a small seeded database. Each test seeds rows
''' through TestDatabase.Execute, calls one method with a filter string in DataTable expression
''' syntax, and compares chosen columns joined by PunchTestData.RowText. Every method reports
''' trouble through the ErrorObj it is given, so each test first asserts an empty message. Where the
''' order a method returns is part of its behaviour, the table is compared as returned; where it is
''' not, the Sorted helper fixes an order first. Dates in RowText output show as month-day
''' hour:minute, so "03-04 00:00" is the attendance day 4 March.
''' </summary>
Public Class ReportManagementTests

    ''' <summary>The punches of PunchTestData and attendance: Asha present 4 March 2024 and 29 December
    ''' 2023, Bala absent 4 March and present (late) 5 March 2024.</summary>
    Private Shared Sub SeedAttendance()
        ' The attendance rows refer to employee ids 1 and 2 and shift 2, which the report readers
        ' join to names such as the shift's "General Shift". The punches are seeded first, and
        ' Execute writes to whichever file TestDatabase.CurrentFile names at that moment.
        PunchTestData.SeedPunches()
        ' Durations are minutes from in to out: 09:00 to 18:30 gives 570, 09:07 to 17:00 gives
        ' 473, and 09:00 to 18:00 gives 540. The absent day uses 1900-01-01 for both times and
        ' zero duration. The 29 December 2023 row lies outside every 2024 filter below, so it
        ' shows whether a date bound is applied.
        TestDatabase.Execute("insert into AttendanceLogs(AttendanceDate,EmployeeId,InTime,OutTime,Duration,LateBy,ShiftId,Status,StatusCode,Present,Absent,OverTime) values " &
            "('2024-03-04 00:00:00',1,'2024-03-04 09:00:00','2024-03-04 18:30:00',570,0,2,'Present','P',1,0,30)," &
            "('2024-03-04 00:00:00',2,'1900-01-01 00:00:00','1900-01-01 00:00:00',0,0,2,'Absent','A',0,1,0)," &
            "('2024-03-05 00:00:00',2,'2024-03-05 09:07:00','2024-03-05 17:00:00',473,7,2,'Present','P',1,0,0)," &
            "('2023-12-29 00:00:00',1,'2023-12-29 09:00:00','2023-12-29 18:00:00',540,0,2,'Present','P',1,0,0)")
    End Sub

    ''' <summary>
    ''' Copies the rows through a DataView with no row filter and the given sort, so tests that do
    ''' not check a method's order can still compare a fixed order. For example, "AttendanceDate,
    ''' EmployeeId" sorts by day and then by employee within a day.
    ''' </summary>
    Private Shared Function Sorted(ByVal Table As DataTable, ByVal Sort As String) As DataTable
        Return New DataView(Table, "", Sort, DataViewRowState.CurrentRows).ToTable()
    End Function

    <Fact>
    Public Sub LoadReportData_ReadsTheAttendanceWithEmployeeAndShift()
        SeedAttendance()
        Dim e As New ErrorObj, ds As DataSet = Nothing
        ' #03/01/2024# is read month first, as 1 March 2024, so the 2023 row drops out and the
        ' three March rows remain.
        ReportManagement.LoadReportData("EmployeeId in (1,2) and AttendanceDate >= #03/01/2024#", e, ds)
        Assert.Equal("", e.Message)
        ' The expected order is newest day first and, on 4 March, employee 1 before employee 2.
        ' The absent day still carries its shift name.
        Assert.Equal("Bala 03-05 00:00 P 473 General Shift|Asha 03-04 00:00 P 570 General Shift|Bala 03-04 00:00 A 0 General Shift",
            PunchTestData.RowText(ds.Tables(0), "EmployeeName", "AttendanceDate", "StatusCode", "Duration", "ShiftFName"))
    End Sub

    <Fact>
    Public Sub LoadReportDataForMatrix_ReadsTheDaysOfTheEmployeesFiltered()
        SeedAttendance()
        Dim e As New ErrorObj, ds As DataSet = Nothing
        ' The filter keeps employee 2 in March only. The code column reads E2, and the late day
        ' keeps LateBy 7 from its 09:07 in time.
        ReportManagement.LoadReportDataForMatrix("EmployeeId=2 and AttendanceDate >= #03/01/2024# and AttendanceDate <= #03/31/2024#", e, ds)
        Assert.Equal("", e.Message)
        Assert.Equal("E2 03-04 00:00 A 0 0|E2 03-05 00:00 P 473 7", PunchTestData.RowText(Sorted(ds.Tables(0), "AttendanceDate"), "EmployeeCode", "AttendanceDate", "StatusCode", "Duration", "LateBy"))
    End Sub

    <Fact>
    Public Sub LoadReportDataForYearlySummary_ReadsTheYearsDays()
        SeedAttendance()
        Dim e As New ErrorObj, ds As DataSet = Nothing
        ReportManagement.LoadReportDataForYearlySummary("AttendanceDate >= #01/01/2024# and AttendanceDate <= #12/31/2024#", e, ds)
        Assert.Equal("", e.Message)
        ' The year bounds drop the 2023 row. Only employee 1's 4 March day carries 30 minutes of
        ' OverTime.
        Assert.Equal("Asha 03-04 00:00 1 30|Bala 03-04 00:00 0 0|Bala 03-05 00:00 1 0",
            PunchTestData.RowText(Sorted(ds.Tables(0), "AttendanceDate, EmployeeId"), "EmployeeName", "AttendanceDate", "Present", "OverTime"))
    End Sub

    <Fact>
    Public Sub GetEmployeeLogDetailsByDatasset_JoinsDeviceLogsAndTheMonthTablesOnce()
        PunchTestData.SeedPunches()
        Dim e As New ErrorObj, ds As New DataSet
        ' The last two arguments bound the period as text dates, February through March 2024.
        ReportManagement.GetEmployeeLogDetailsByDatasset(ds, "EmployeeId in (1,2)", e, "2024-02-01", "2024-03-31")
        Assert.Equal("", e.Message)
        ' Expects five seeded punches from 27 February to 5 March, newest first, each appearing
        ' once. Reading through DefaultView.ToTable makes any sort or row filter the method set on
        ' the view part of what is checked.
        Assert.Equal("Bala 03-05 09:07|Asha 03-04 18:30|Asha 03-04 09:00|Asha 02-28 09:05|Bala 02-27 08:55", PunchTestData.RowText(ds.Tables(0).DefaultView.ToTable(), "EmployeeName", "LogDate"))
    End Sub

    <Fact>
    Public Sub GetEmployeeCanteenLogsInDatasset_ReadsThePunchesOfCanteenItems()
        PunchTestData.SeedPunches()
        ' Each canteen punch's WorkCode matches a CanteenItemCode, so '5' gives Lunch and '6'
        ' gives Tea. Device user ids 101 and 102 come back as employees 1 and 2.
        TestDatabase.Execute("insert into CanteenItems(CanteenItemName,CanteenItemCode) values('Lunch','5'),('Tea','6');" &
            "insert into DeviceLogs(DeviceId,UserId,LogDate,WorkCode) values(2,'101','2024-03-04 13:00:00','5'),(2,'102','2024-03-04 16:00:00','6'),(2,'102','2024-03-04 13:05:00','5')")
        Dim e As New ErrorObj, ds As New DataSet
        ' Seeded punches from 4 March onward also pass this date bound, yet only the three punches
        ' carrying a canteen work code come back.
        ReportManagement.GetEmployeeCanteenLogsInDatasset(ds, "LogDate >= #03/04/2024#", e)
        Assert.Equal("", e.Message)
        Assert.Equal("Asha 03-04 13:00 Lunch|Bala 03-04 16:00 Tea|Bala 03-04 13:05 Lunch", PunchTestData.RowText(ds.Tables(0), "EmployeeName", "LogDate", "CanteenItemName"))
    End Sub

    <Fact>
    Public Sub GetCustomReportField_ReadsTheReportsFieldsInOrder()
        TestDatabase.CreateUpgraded()
        ' Values are, in order, ReportName, display name, value name and FieldOrder. The Monthly
        ' row checks that only the named report is read.
        TestDatabase.Execute("insert into ReportCustom values('Daily','Name','EmployeeName',2),('Daily','Code','EmployeeCode',1),('Monthly','Late','LateBy',1)")
        Dim e As New ErrorObj, l As New ArrayList
        ReportManagement.GetCustomReportField("Daily", e, l)
        Assert.Equal("", e.Message)
        ' Code comes first because its FieldOrder is 1, although it was inserted second.
        Assert.Equal("Code EmployeeCode|Name EmployeeName", String.Join("|", l.Cast(Of RecordList)().Select(Function(r) r.Name & " " & r.Valuename)))
    End Sub

    <Fact>
    Public Sub SaveExportedList_ReplacesTheReportsFieldList()
        TestDatabase.CreateUpgraded()
        ' The Daily row is to be replaced. The Monthly row shows that other reports are left
        ' alone.
        TestDatabase.Execute("insert into ReportCustom values('Daily','Late','LateBy',1),('Monthly','Late','LateBy',1)")
        Dim e As New ErrorObj
        ' FieldOrder in the stored rows is the list position counted from 1: Code gets 1 and Name
        ' gets 2. The old Daily Late row is gone.
        ReportManagement.SaveExportedList("Daily", New ArrayList From {New RecordList With {.Name = "Code", .Valuename = "EmployeeCode"},
            New RecordList With {.Name = "Name", .Valuename = "EmployeeName"}}, e)
        Assert.Equal("", e.Message)
        ' The subquery orders by report and field order so the group_concat output is stable.
        Assert.Equal("Daily Code EmployeeCode 1|Daily Name EmployeeName 2|Monthly Late LateBy 1", TestDatabase.Scalar("select group_concat(ReportName || ' ' || " &
            "ReportFieldDisplayName || ' ' || ReportFieldValueName || ' ' || FieldOrder, '|') from (select * from ReportCustom order by ReportName, FieldOrder)"))
    End Sub

    <Fact>
    Public Sub GetLeaveEntryDetailsWithFilterExperession_ReadsTheLeavesWithTheirType()
        PunchTestData.SeedPunches()
        ' Leave type ids follow insertion order, CL 1 and SL 2. The April leave falls outside the
        ' filter.
        TestDatabase.Execute("insert into LeaveTypes(LeaveTypeSName) values('CL'),('SL');insert into LeaveEntries(EmployeeId,LeaveTypeId,LeaveStatus,FromDate,ToDate,Remarks) values " &
            "(1,1,'Full','2024-03-11 00:00:00','2024-03-12 00:00:00','trip'),(2,2,'Full','2024-03-20 00:00:00','2024-03-20 00:00:00','flu'),(2,1,'Full','2024-04-01 00:00:00','2024-04-01 00:00:00','')")
        Dim e As New ErrorObj, ds As New DataSet
        ReportManagement.GetLeaveEntryDetailsWithFilterExperession("FromDate >= #03/01/2024# and FromDate <= #03/31/2024#", e, ds)
        Assert.Equal("", e.Message)
        ' The leave's Remarks column arrives as LeaveRemarks, next to the type's short name.
        Assert.Equal("Bala SL 03-20 00:00 flu|Asha CL 03-11 00:00 trip", PunchTestData.RowText(ds.Tables(0), "EmployeeName", "LeaveTypeSName", "FromDate", "LeaveRemarks"))
    End Sub

    <Fact>
    Public Sub GetOutDoorEntryDetailsWithFilterExperession_ReadsTheODEntriesOnly()
        PunchTestData.SeedPunches()
        ' Only the two OD rows should come back. The CO row matches the employee filter but not
        ' the entry type.
        TestDatabase.Execute("insert into SpecialEntries(EmployeeId,FromDate,ToDate,SpecialType,Duration,Remarks) values(2,'2024-03-06 00:00:00','2024-03-06 00:00:00','OD',480,'client')," &
            "(1,'2024-03-07 00:00:00','2024-03-07 00:00:00','OD',240,'bank'),(1,'2024-03-08 00:00:00','2024-03-08 00:00:00','CO',480,'')")
        Dim e As New ErrorObj, ds As New DataSet
        ReportManagement.GetOutDoorEntryDetailsWithFilterExperession("EmployeeId in (1,2)", e, ds)
        Assert.Equal("", e.Message)
        ' Remarks arrive as SpecialEntriesRemarks, and Duration is returned as stored.
        Assert.Equal("Asha 03-07 00:00 240 bank|Bala 03-06 00:00 480 client", PunchTestData.RowText(ds.Tables(0), "EmployeeName", "FromDate", "Duration", "SpecialEntriesRemarks"))
    End Sub

    <Fact>
    Public Sub GetEmployeeShiftSchedulerDetails_ReadsTheShiftsHolidaysAndAssignmentsOfThePeriod()
        PunchTestData.SeedPunches()
        ' Each table gets a row inside March and one outside it: the May holiday, employee 2's
        ' January shift and the June calendar day must drop out, while the department shift
        ' spanning the whole year stays. Employee 2 is set to RecordStatus 0, so the employee
        ' table should hold employee 1 only.
        TestDatabase.Execute("insert into Holidays(HolidayDate,CompanyId) values('2024-03-08 00:00:00',1),('2024-05-01 00:00:00',1);" &
            "insert into EmployeeShift(EmployeeId,ShiftId,FromDate,ToDate) values(1,2,'2024-03-01 00:00:00','2024-03-31 00:00:00'),(2,2,'2024-01-01 00:00:00','2024-01-31 00:00:00');" &
            "insert into CompanyDepartmentShifts(DepartmentId,ShiftId,FromDate,ToDate,CompanyId) values(1,2,'2024-01-01 00:00:00','2024-12-31 00:00:00',1);" &
            "insert into ShiftCalendarShifts(ShiftCalendarId,ShiftDate,ShiftId) values(1,'2024-03-10 00:00:00',1),(1,'2024-06-10 00:00:00',1);update Employees set RecordStatus=0 where EmployeeId=2")
        Dim e As New ErrorObj, ds As New DataSet
        ' The period is given as two text dates covering the whole of March 2024.
        ReportManagement.GetEmployeeShiftSchedulerDetails("EmployeeId in (1,2)", "2024-03-01", "2024-03-31", e, ds)
        Assert.Equal("", e.Message)
        ' Shift details are not bounded by the period: all four shift ids are listed.
        Assert.Equal("1 2 3 4", PunchTestData.RowText(ds.Tables("ShiftDetails"), "ShiftId").Replace("|", " "))
        Assert.Equal("03-08 00:00", PunchTestData.RowText(ds.Tables("HolidayDetails"), "HolidayDate"))
        Assert.Equal("1 2 03-01 00:00", PunchTestData.RowText(ds.Tables("EmployeeShift"), "EmployeeId", "ShiftId", "FromDate"))
        Assert.Equal("1 2 1", PunchTestData.RowText(ds.Tables("Departmentshift"), "DepartmentId", "ShiftId", "CompanyId"))
        Assert.Equal("03-10 00:00 1", PunchTestData.RowText(ds.Tables("ShiftCalendershift"), "ShiftDate", "ShiftId"))
        ' Only the active employee is listed, with its category's short name.
        Assert.Equal("Asha Default", PunchTestData.RowText(ds.Tables("Employee&CategoryDetails"), "EmployeeName", "CategorySName"))
    End Sub

    <Fact>
    Public Sub GetGenerateMemoDetails_ReadsTheDaysTheFilterPicks()
        SeedAttendance()
        Dim e As New ErrorObj, dv As DataView = Nothing
        ' The filter picks absent days or days late by more than 5 minutes. Employee 2's absent 4
        ' March and late-by-7 5 March qualify; employee 1's days do not.
        ReportManagement.GetGenerateMemoDetails(dv, "1", "(StatusCode='A' or LateBy > 5)", e)
        Assert.Equal("", e.Message)
        Assert.Equal("Bala 03-04 00:00 A|Bala 03-05 00:00 P", PunchTestData.RowText(Sorted(dv.ToTable(), "AttendanceDate"), "EmployeeName", "AttendanceDate", "StatusCode"))
    End Sub

    <Fact>
    Public Sub LoadReportDataForVehicleLogs_ReadsTheLogsWithVehicleAndPerson()
        PunchTestData.SeedPunches()
        ' Vehicle ids follow insertion order (1 is KA01, 2 is KA02). ConcernPerson holds an
        ' employee id, which comes back as the employee's name.
        TestDatabase.Execute("insert into Vehicles(VehicleNumber,VehicleType) values('KA01','Car'),('KA02','Van');insert into VehicleLogs(VehicleId,ConcernPerson,VehicleInTime,VehicleOutTime) values " &
            "(1,1,'2024-03-04 10:00:00','2024-03-04 11:00:00'),(2,2,'2024-03-05 10:00:00','2024-03-05 12:00:00'),(1,2,'2024-03-06 08:00:00','2024-03-06 09:00:00')")
        Dim e As New ErrorObj, ds As DataSet = Nothing
        ' The 6 March log is not before the bound and is left out; the rest come back newest
        ' first.
        ReportManagement.LoadReportDataForVehicleLogs("VehicleInTime < #03/06/2024#", e, ds)
        Assert.Equal("", e.Message)
        Assert.Equal("KA02 Van Bala|KA01 Car Asha", PunchTestData.RowText(ds.Tables(0), "VehicleNumber", "VehicleType", "EmployeeName"))
    End Sub

    <Fact>
    Public Sub GetEmployeePaySlipRecordInDatasset_ReadsTheMonthsPayslips()
        PunchTestData.SeedPunches()
        ' Basic is stored as text. The February payslip is left out by the date filter.
        TestDatabase.Execute("insert into PayslipRecords(PayslipDate,EmployeeId,Basic) values('2024-03-31 00:00:00',2,'15000'),('2024-03-31 00:00:00',1,'20000'),('2024-02-29 00:00:00',1,'19000')")
        Dim e As New ErrorObj, ds As New DataSet
        ReportManagement.GetEmployeePaySlipRecordInDatasset(ds, "PayslipDate = #03/31/2024#", e)
        Assert.Equal("", e.Message)
        ' E1 is expected before E2, although employee 2's row was inserted first.
        Assert.Equal("E1 20000|E2 15000", PunchTestData.RowText(ds.Tables(0), "EmployeeCode", "Basic"))
    End Sub

    <Fact>
    Public Sub GetEmployeeLoanRecordInDatasset_ReadsTheLoans()
        PunchTestData.SeedPunches()
        TestDatabase.Execute("insert into LoanDetails(EmployeeId,LoanDate,LoanAmount) values(2,'2024-03-01 00:00:00','5000'),(1,'2024-03-02 00:00:00','800')")
        Dim e As New ErrorObj, ds As New DataSet
        ' The fourth argument is passed with its leading space as given. The expected order puts
        ' employee 2's 5000 loan first.
        ReportManagement.GetEmployeeLoanRecordInDatasset(ds, "EmployeeId in (1,2)", e, " desc")
        Assert.Equal("", e.Message)
        Assert.Equal("Bala 5000|Asha 800", PunchTestData.RowText(ds.Tables(0), "EmployeeName", "LoanAmount"))
    End Sub

    <Fact>
    Public Sub GetEmployeeReimbursementRecordInDatasset_ReadsTheReimbursements()
        PunchTestData.SeedPunches()
        TestDatabase.Execute("insert into Reimbursements(EmployeeId,ReimbursementDate,ReimbursementReason,ReimbursementAmount) values(1,'2024-03-09 00:00:00','travel','800'),(2,'2024-03-10 00:00:00','meal','120')")
        Dim e As New ErrorObj, ds As New DataSet
        ' Both rows pass the date bound. Reason and amount come back as stored, beside the
        ' employee's name.
        ReportManagement.GetEmployeeReimbursementRecordInDatasset(ds, "ReimbursementDate >= #03/01/2024#", e)
        Assert.Equal("", e.Message)
        Assert.Equal("Asha travel 800|Bala meal 120", PunchTestData.RowText(ds.Tables(0), "EmployeeName", "ReimbursementReason", "ReimbursementAmount"))
    End Sub

    <Fact>
    Public Sub GetDayStatusByEmployeeIdAndAttDate_GivesTheDaysStatusCode()
        SeedAttendance()
        Dim e As New ErrorObj
        ' Status is read for one employee and day: 'A' for employee 2's absent day, 'P' for the
        ' late but present one.
        Assert.Equal("A", ReportManagement.GetDayStatusByEmployeeIdAndAttDate(2, #3/4/2024#, e))
        Assert.Equal("P", ReportManagement.GetDayStatusByEmployeeIdAndAttDate(2, #3/5/2024#, e))
        ' Employee 1 has no attendance row on 5 March, which gives an empty string and leaves the
        ' error message empty.
        Assert.Equal("", ReportManagement.GetDayStatusByEmployeeIdAndAttDate(1, #3/5/2024#, e))
        Assert.Equal("", e.Message)
    End Sub

    <Fact>
    Public Sub GetManualEntryDetailsWithFilterExperession_JoinsTheManualPunchesOfDeviceLogsAndTheMonthTables()
        PunchTestData.SeedPunches()
        ' C2 holds who made the entry, and C3 marks the punch manual. The 09:07 punch for device
        ' user 102 on 5 March has the same time as a seeded punch.
        TestDatabase.Execute("insert into DeviceLogs(DeviceId,UserId,LogDate,C2,C3) values(1,'101','2024-02-28 12:00:00','admin','Manual'),(1,'102','2024-03-05 09:07:00','admin','Manual')")
        Dim e As New ErrorObj, ds As New DataSet
        ReportManagement.GetManualEntryDetailsWithFilterExperession("EmployeeId in (1,2)", e, ds, "2024-02-01", "2024-03-31")
        Assert.Equal("", e.Message)
        ' The seeded 4 March 09:00 punch also comes back with admin. The 09:07 punch appears only
        ' once. C2 is returned as DC2.
        Assert.Equal("Bala 03-05 09:07 admin|Asha 03-04 09:00 admin|Asha 02-28 12:00 admin", PunchTestData.RowText(ds.Tables(0).DefaultView.ToTable(), "EmployeeName", "LogDate", "DC2"))
    End Sub
End Class
