''' <summary>Employees and punches for the manual-entry and report tests.</summary>
Friend Module PunchTestData
    ''' <summary>Asha (EmployeeId 1, device code 101) and Bala (2, 102) on a 6.6 database, a reader
    ''' "Gate" (DeviceId 3), and punches in DeviceLogs and the month tables of February and March 2024.
    ''' 101 at 4 March 18:30 is in both DeviceLogs and DeviceLogs_3_2024.</summary>
    Public Sub SeedPunches()
        ' The tests rely on the upgraded database already holding devices 1 ME(Attendance) and 2
        ' ME(Canteen). That is why the Gate reader inserted here gets DeviceId 3, while the Manual
        ' rows in the March table use DeviceId 1.
        TestDatabase.CreateUpgraded()
        TestDatabase.Execute("insert into Employees(EmployeeName,EmployeeCode,CompanyId,DepartmentId,CategoryId,EmployeeCodeInDevice,StringCode,NumericCode,RecordStatus) values " &
            "('Asha','E1',1,1,1,'101','E',1,1),('Bala','E2',1,1,1,'102','E',2,1);" &
            "insert into Devices(DeviceFName,DeviceSName,DeviceType) values('Gate','Gate','Attendance');" &
            "insert into DeviceLogs(DeviceId,UserId,LogDate,Direction,WorkCode) values(3,'101','2024-02-28 09:05:00','in','0'),(3,'101','2024-03-04 18:30:00','out','0');" &
            MonthTable(2) & MonthTable(3) &
            "insert into DeviceLogs_2_2024(DeviceId,UserId,LogDate,Direction) values(3,'102','2024-02-27 08:55:00','in');" &
            "insert into DeviceLogs_3_2024(DeviceId,UserId,LogDate,Direction,WorkCode,C2,C3) values(1,'101','2024-03-04 09:00:00','in','0','admin','Manual')," &
            "(3,'101','2024-03-04 18:30:00','out','0','',''),(1,'102','2024-03-05 09:07:00','in','0','admin','Manual')")
    End Sub

    ''' <summary>
    ''' The UNIQUE (UserId, LogDate) constraint lets the database itself refuse a second punch by
    ''' the same device code at the same moment. The month number is not zero-padded, so
    ''' MonthTable(3) creates DeviceLogs_3_2024.
    ''' </summary>
    Private Function MonthTable(ByVal Month As Integer) As String
        Return "CREATE TABLE DeviceLogs_" & Month & "_2024 (DeviceLogId INTEGER PRIMARY KEY AUTOINCREMENT, DownloadDate DATETIME, DeviceId INTEGER, " &
            "UserId TEXT NOT NULL, LogDate DATETIME NOT NULL, Direction TEXT, AttDirection TEXT, C1 TEXT, C2 TEXT, C3 TEXT, WorkCode TEXT, UNIQUE (UserId, LogDate));"
    End Function

    ''' <summary>The rows in their order, one "value value ..." a row, dates as MM-dd HH:mm.</summary>
    Public Function RowText(ByVal Table As DataTable, ByVal ParamArray Columns() As String) As String
        ' Each listed column is read by name from every row, in table order. Date values become
        ' MM-dd HH:mm, so comparisons ignore seconds and culture; any other value uses ToString,
        ' which turns DBNull into an empty string. For example, UserId 101 and LogDate 4 March
        ' 18:30 give "101 03-04 18:30", and rows are joined by "|".
        Return String.Join("|", Table.Rows.Cast(Of DataRow)().Select(Function(r) String.Join(" ", Columns.Select(
            Function(c) If(TypeOf r(c) Is Date, CDate(r(c)).ToString("MM-dd HH:mm"), r(c).ToString())))))
    End Function

    ''' <summary>
    ''' Each row becomes "UserId MM-dd HH:mm C3", sorted by LogDate and then UserId. substr(LogDate,
    ''' 6, 11) takes characters 6 to 16 of the stored text, so 2024-03-04 18:30:00 gives 03-04
    ''' 18:30. A null C3 becomes '' and leaves a trailing space, as in "102 02-27 08:55 ".
    ''' </summary>
    Public Function MonthRows(ByVal Table As String) As String
        Return TestDatabase.Scalar("select group_concat(UserId || ' ' || substr(LogDate, 6, 11) || ' ' || ifnull(C3, ''), '|') from (select * from " & Table & " order by LogDate, UserId)").ToString()
    End Function
End Module

Public Class ManualEntryManagementTests

    ''' <summary>
    ''' Every entry built here is an "in" punch on manual device 1 by admin, marked Manual. Tests
    ''' change single fields afterwards.
    ''' </summary>
    Private Shared Function Entry(ByVal LogDate As Date, ByVal ParamArray Codes() As String) As ManualEntry
        Return New ManualEntry With {.EmployeeList = New ArrayList(Codes), .ManualEntryDate = LogDate, .DeviceId = 1, .Direction = "in",
            .WorkCode = "0", .EntryBy = "admin", .EntryStatus = "Manual"}
    End Function

    <Fact>
    Public Sub AddManualEntry_WritesOnePunchAnEmployeeIntoANewMonthTable()
        PunchTestData.SeedPunches()
        ' No April table was seeded, so this test expects AddManualEntry to create
        ' DeviceLogs_4_2024 itself before writing one row for each code.
        Dim e As New ErrorObj, m = Entry(#4/2/2024 9:30:00 AM#, "101", "102")
        ' The apostrophe checks that the work code reaches the table unaltered; the group_concat
        ' below expects "O'T,O'T".
        m.WorkCode = "O'T"
        ManualEntryManagement.AddManualEntry(m, e)
        Assert.Equal("", e.Message)
        Assert.Equal("101 04-02 09:30 Manual|102 04-02 09:30 Manual", PunchTestData.MonthRows("DeviceLogs_4_2024"))
        Assert.Equal("O'T,O'T", TestDatabase.Scalar("select group_concat(WorkCode) from DeviceLogs_4_2024"))
        ' The fresh April table numbers its two rows 1 and 2, and the entry is expected to come
        ' back carrying the id of the second one.
        Assert.Equal(2, m.ManualEntryId)
    End Sub

    <Fact>
    Public Sub AddManualEntry_SkipsAPunchAlreadyInDeviceLogsOrTheMonthTable()
        PunchTestData.SeedPunches()
        Dim e As New ErrorObj
        ' 101 at 28 February 09:05 exists only in DeviceLogs and not in DeviceLogs_2_2024. The
        ' February table is still expected to stay unchanged, so the duplicate check looks at
        ' DeviceLogs too.
        ManualEntryManagement.AddManualEntry(Entry(#2/28/2024 9:05:00 AM#, "101"), e)
        ' 101 already has 4 March 09:00 in the March table, so only 102 is added. The shared
        ' ErrorObj stays empty, so a skipped duplicate is not reported as an error.
        ManualEntryManagement.AddManualEntry(Entry(#3/4/2024 9:00:00 AM#, "101", "102"), e)
        Assert.Equal("", e.Message)
        Assert.Equal("102 02-27 08:55 ", PunchTestData.MonthRows("DeviceLogs_2_2024"))
        Assert.Equal("101 03-04 09:00 Manual|102 03-04 09:00 Manual|101 03-04 18:30 |102 03-05 09:07 Manual", PunchTestData.MonthRows("DeviceLogs_3_2024"))
    End Sub

    <Fact>
    Public Sub UpdateManualEntryById_ReplacesThePunchWithTheEditedOne()
        PunchTestData.SeedPunches()
        Dim e As New ErrorObj, m = Entry(#3/4/2024 6:45:00 PM#)
        ' Row 2 of DeviceLogs_3_2024 is 101's 18:30 out punch. The edit moves it to 18:45 and sets
        ' its status to Edited.
        m.ManualEntryId = 2 : m.EntryTableName = "DeviceLogs_3_2024" : m.UserId = "101" : m.EmpDeviceId = "101" : m.EntryStatus = "Edited"
        ManualEntryManagement.UpdateManualEntryById(m, e)
        Assert.Equal("", e.Message)
        Assert.Equal("101 03-04 09:00 Manual|101 03-04 18:45 Edited|102 03-05 09:07 Manual", PunchTestData.MonthRows("DeviceLogs_3_2024"))
        ' The id 4 is one past the three seeded rows. The edited punch is therefore stored as a
        ' new row and row 2 is removed, rather than row 2 being changed in place.
        Assert.Equal(4, m.ManualEntryId)
    End Sub

    <Fact>
    Public Sub UpdateManualEntryById_RefusesATimeTheEmployeeAlreadyHas()
        PunchTestData.SeedPunches()
        Dim e As New ErrorObj, m = Entry(#3/4/2024 9:00:00 AM#)
        ' 09:00 on 4 March collides with 101's existing row 1. The update must fail with
        ' "Duplicate entry" and leave row 2 at 18:30 untouched.
        m.ManualEntryId = 2 : m.EntryTableName = "DeviceLogs_3_2024" : m.UserId = "101" : m.EmpDeviceId = "101"
        ManualEntryManagement.UpdateManualEntryById(m, e)
        Assert.Equal("Duplicate entry", e.Message)
        Assert.Equal("101 03-04 09:00 Manual|101 03-04 18:30 |102 03-05 09:07 Manual", PunchTestData.MonthRows("DeviceLogs_3_2024"))
    End Sub

    <Fact>
    Public Sub DeleteManualEntryById_RemovesThatPunchOnly()
        PunchTestData.SeedPunches()
        Dim e As New ErrorObj
        ' Ids 1 and 3 are the two Manual rows. Only the 18:30 device punch remains, and DeviceLogs
        ' is not touched.
        ManualEntryManagement.DeleteManualEntryById(1, e, "DeviceLogs_3_2024")
        ManualEntryManagement.DeleteManualEntryById(3, e, "DeviceLogs_3_2024")
        Assert.Equal("", e.Message)
        Assert.Equal("101 03-04 18:30 ", PunchTestData.MonthRows("DeviceLogs_3_2024"))
    End Sub

    <Fact>
    Public Sub GetManualEntryDetailsById_ReadsThePunchAndItsEmployee()
        PunchTestData.SeedPunches()
        ' Only the id and table name are set here. The expected name and EmployeeId come from
        ' Employees, linked through device codes 101 and 102.
        Dim e As New ErrorObj, a As New ManualEntry With {.ManualEntryId = 1, .EntryTableName = "DeviceLogs_3_2024"}
        Dim b As New ManualEntry With {.ManualEntryId = 3, .EntryTableName = "DeviceLogs_3_2024"}
        ManualEntryManagement.GetManualEntryDetailsById(a, e)
        ManualEntryManagement.GetManualEntryDetailsById(b, e)
        Assert.Equal("", e.Message)
        Assert.Equal("Asha 1 101 03-04 09:00 1 in admin Manual", String.Join(" ", a.EmployeeName, a.EmployeeId, a.UserId, a.ManualEntryDate.ToString("MM-dd HH:mm"), a.DeviceId, a.Direction, a.EntryBy, a.EntryStatus))
        Assert.Equal("Bala 2 102 03-05 09:07", String.Join(" ", b.EmployeeName, b.EmployeeId, b.UserId, b.ManualEntryDate.ToString("MM-dd HH:mm")))
    End Sub

    <Fact>
    Public Sub GetDeviceList_ListsEveryDeviceByShortName()
        PunchTestData.SeedPunches()
        Dim e As New ErrorObj, l As New ArrayList
        ManualEntryManagement.GetDeviceList(l, e)
        ' Gate comes before devices 1 and 2 despite its larger id, so the list is ordered by name,
        ' not by id.
        Assert.Equal("3 Gate|1 ME(Attendance)|2 ME(Canteen)", String.Join("|", l.Cast(Of RecordList)().Select(Function(r) r.Id & " " & r.Name)))
    End Sub

    <Fact>
    Public Sub GetManualEntriersDeviceList_ListsTheTwoManualEntryDevicesOnly()
        PunchTestData.SeedPunches()
        Dim e As New ErrorObj, l As New ArrayList
        ManualEntryManagement.GetManualEntriersDeviceList(l, e)
        ' The Gate reader is left out; only the two upgrade-created manual devices are listed.
        Assert.Equal("1 ME(Attendance)|2 ME(Canteen)", String.Join("|", l.Cast(Of RecordList)().Select(Function(r) r.Id & " " & r.Name)))
    End Sub

    <Fact>
    Public Sub GetDeviceLogEntryDetailsByFromAndTodate_JoinsDeviceLogsAndTheMonthTablesOnce()
        PunchTestData.SeedPunches()
        Dim e As New ErrorObj, dv As DataView = Nothing
        ' The 18:30 punch on the to-date is returned, so the whole last day counts. That punch is
        ' stored in both DeviceLogs and the March table but appears once, and rows come newest
        ' first.
        ManualEntryManagement.GetDeviceLogEntryDetailsByFromAndTodate(dv, "2024-02-28", "2024-03-04", e)
        Assert.Equal("101 03-04 18:30|101 03-04 09:00|101 02-28 09:05", PunchTestData.RowText(dv.ToTable(), "UserId", "LogDate"))
        ' Widening the range to both whole months adds 102's punches from 27 February and 5 March.
        ManualEntryManagement.GetDeviceLogEntryDetailsByFromAndTodate(dv, "2024-02-01", "2024-03-31", e)
        Assert.Equal("", e.Message)
        Assert.Equal("102 03-05 09:07|101 03-04 18:30|101 03-04 09:00|101 02-28 09:05|102 02-27 08:55", PunchTestData.RowText(dv.ToTable(), "UserId", "LogDate"))
    End Sub

    <Fact>
    Public Sub RestoreDeviceLogs_PutsBackedUpLogsIntoTheMonthTableAndSkipsARepeat()
        PunchTestData.SeedPunches()
        Dim e As New ErrorObj
        ' EntryTableName is empty, so the April table is expected to be chosen from
        ' ManualEntryDate. The repeated call with the same punch must add nothing and raise no
        ' error.
        Dim m As New ManualEntry With {.DeviceId = 3, .ManualEntryDate = #4/2/2024 9:00:00 AM#, .UserId = "101", .Direction = "in", .WorkCode = "O'T", .EntryTableName = ""}
        ManualEntryManagement.RestoreDeviceLogs(m, e)
        ManualEntryManagement.RestoreDeviceLogs(m, e)
        m.UserId = "102"
        ManualEntryManagement.RestoreDeviceLogs(m, e)
        Assert.Equal("", e.Message)
        Assert.Equal("101 04-02 09:00 |102 04-02 09:00 ", PunchTestData.MonthRows("DeviceLogs_4_2024"))
        Assert.Equal("O'T,O'T", TestDatabase.Scalar("select group_concat(WorkCode) from DeviceLogs_4_2024"))
        ' 102 at 5 March 09:07 is already in the March table, and 101 at 28 February is only in
        ' DeviceLogs. Both restores are expected to leave every table unchanged.
        m.ManualEntryDate = #3/5/2024 9:07:00 AM#
        ManualEntryManagement.RestoreDeviceLogs(m, e)
        m.ManualEntryDate = #2/28/2024 9:05:00 AM# : m.UserId = "101"
        ManualEntryManagement.RestoreDeviceLogs(m, e)
        Assert.Equal("", e.Message)
        Assert.Equal("101 03-04 09:00 Manual|101 03-04 18:30 |102 03-05 09:07 Manual", PunchTestData.MonthRows("DeviceLogs_3_2024"))
        Assert.Equal("102 02-27 08:55 ", PunchTestData.MonthRows("DeviceLogs_2_2024"))
    End Sub

    <Fact>
    Public Sub GetManualLogDetailsWithFilterExperession_ListsTheMonthFromBothTablesWithTheirNames()
        PunchTestData.SeedPunches()
        Dim e As New ErrorObj, dv As DataView = Nothing
        ' Arguments after the filter are the month "3" and year "2024". The 18:30 punch held in
        ' both tables is listed once, with TableName DeviceLogs rather than the month table.
        ManualEntryManagement.GetManualLogDetailsWithFilterExperession(dv, "1", "EmployeeId in (1,2)", e, "3", "2024")
        Assert.Equal("", e.Message)
        Assert.Equal("Bala 03-05 09:07 DeviceLogs_3_2024|Asha 03-04 18:30 DeviceLogs|Asha 03-04 09:00 DeviceLogs_3_2024", PunchTestData.RowText(dv.ToTable(), "EmployeeName", "LogDate", "TableName"))
        ' For February, 101's only punch is the DeviceLogs one, and the EmployeeId=1 filter drops
        ' Bala's 27 February punch.
        ManualEntryManagement.GetManualLogDetailsWithFilterExperession(dv, "1", "EmployeeId=1", e, "2", "2024")
        Assert.Equal("Asha 02-28 09:05 DeviceLogs", PunchTestData.RowText(dv.ToTable(), "EmployeeName", "LogDate", "TableName"))
    End Sub

    <Fact>
    Public Sub GetEmployeeLogDetailsWithFilterExperession_ListsTheMonthTableOnly()
        PunchTestData.SeedPunches()
        Dim e As New ErrorObj, dv As DataView = Nothing
        ' Here the 18:30 punch is reported from DeviceLogs_3_2024, because only the month table is
        ' read.
        ManualEntryManagement.GetEmployeeLogDetailsWithFilterExperession(dv, "1", "EmployeeId in (1,2)", e, "3", "2024")
        Assert.Equal("", e.Message)
        Assert.Equal("Bala 03-05 09:07 DeviceLogs_3_2024|Asha 03-04 18:30 DeviceLogs_3_2024|Asha 03-04 09:00 DeviceLogs_3_2024", PunchTestData.RowText(dv.ToTable(), "EmployeeName", "LogDate", "TableName"))
        ' The filter expression works on view columns such as Direction, not only on EmployeeId.
        ManualEntryManagement.GetEmployeeLogDetailsWithFilterExperession(dv, "1", "Direction='out'", e, "3", "2024")
        Assert.Equal("Asha 03-04 18:30 DeviceLogs_3_2024", PunchTestData.RowText(dv.ToTable(), "EmployeeName", "LogDate", "TableName"))
    End Sub

    <Fact>
    Public Sub GetESSEmployeeLogDetailsWithFilterExperession_ListsOneEmployeesMonth()
        PunchTestData.SeedPunches()
        Dim e As New ErrorObj, dv As DataView = Nothing
        ManualEntryManagement.GetESSEmployeeLogDetailsWithFilterExperession(dv, "1", "EmployeeId=2", e, "3", "2024")
        Assert.Equal("", e.Message)
        Assert.Equal("Bala 03-05 09:07 DeviceLogs_3_2024", PunchTestData.RowText(dv.ToTable(), "EmployeeName", "LogDate", "TableName"))
        ' Under a day-first date setting too, the month starts on its first day.
        Dim Culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            ManualEntryManagement.GetESSEmployeeLogDetailsWithFilterExperession(dv, "1", "EmployeeId=1", e, "3", "2024")
        Finally
            ' Restoring in Finally keeps a failing call from leaving later tests on the en-GB
            ' culture.
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try
        ' Asha's March punches come back newest first, with the shared 18:30 punch attributed to
        ' DeviceLogs.
        Assert.Equal("Asha 03-04 18:30 DeviceLogs|Asha 03-04 09:00 DeviceLogs_3_2024", PunchTestData.RowText(dv.ToTable(), "EmployeeName", "LogDate", "TableName"))
    End Sub

    <Fact>
    Public Sub GetEmployeeLogsForCustomExport_ListsEveryMonthOldestFirst()
        PunchTestData.SeedPunches()
        Dim e As New ErrorObj, dv As DataView = Nothing
        ' "1=1" keeps every row. Punches from both month tables and DeviceLogs come oldest first,
        ' and 4 March 18:30 appears once.
        ManualEntryManagement.GetEmployeeLogsForCustomExport(dv, "1", "1=1", e, "2024-02-01", "2024-03-31")
        Assert.Equal("", e.Message)
        Assert.Equal("E2 02-27 08:55|E1 02-28 09:05|E1 03-04 09:00|E1 03-04 18:30|E2 03-05 09:07", PunchTestData.RowText(dv.ToTable(), "EmployeeCode", "LogDate"))
        ' A DataView expression reads #03/01/2024# as month/day in the invariant culture, so the
        ' filter keeps 1 March onward.
        ManualEntryManagement.GetEmployeeLogsForCustomExport(dv, "1", "EmployeeId=1 and LogDate >= #03/01/2024#", e, "2024-03-01", "2024-03-31")
        Assert.Equal("E1 03-04 09:00|E1 03-04 18:30", PunchTestData.RowText(dv.ToTable(), "EmployeeCode", "LogDate"))
    End Sub
End Class
