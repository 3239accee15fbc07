Imports System.IO
Imports System.Linq
Imports eTimeTrackLiteLibrary.Utilities

''' <summary>
''' DeviceManagement's device-log, employee bio-data and log-record-format jobs, run from their
''' entry methods on a database brought to 6.6.
''' </summary>
Public Class DeviceLogsTests

    ''' <summary>
    ''' Convert.ToString turns a NULL result into "", so a query that finds no rows, such as
    ''' group_concat over none, compares equal to "".
    ''' </summary>
    Private Shared Function S(ByVal Sql As String) As String
        Return Convert.ToString(TestDatabase.Scalar(Sql))
    End Function

    Private Shared Function Rows(ByVal View As DataView, ByVal ParamArray Columns() As String) As String
        ' Each row becomes its chosen columns joined by spaces, and rows are joined by "|" in the
        ' view's current order, so a Sort set on the view changes the string.
        Return String.Join("|", View.Cast(Of DataRowView).Select(Function(r) String.Join(" ", Columns.Select(Function(c) Convert.ToString(r(c))))))
    End Function

    ''' <summary>A 6.6 database with devices 3 (in), 4 (out), 5 (altinout) and 6 (inout).</summary>
    Private Shared Sub WithDevices()
        TestDatabase.CreateUpgraded()
        ' The four direction values cover each device type the direction tests compare, and all
        ' four devices use download type 1.
        TestDatabase.Execute("insert into Devices(DeviceId,DeviceFName,DeviceSName,SerialNumber,DeviceDirection,DownLoadType) values " &
            "(3,'Gate In','GI','SN3','in',1),(4,'Gate Out','GO','SN4','out',1),(5,'Gate Alt','GA','SN5','altinout',1),(6,'Gate Both','GB','SN6','inout',1)")
    End Sub

    ''' <summary>
    ''' Punches default to direction "out" and a fixed download date; WorkCode, PunchDirectionId and
    ''' VerifyMode are fixed so their stored copies can be checked.
    ''' </summary>
    Private Shared Function Punch(ByVal DeviceId As Integer, ByVal Code As String, ByVal LogDate As String, Optional ByVal Direction As String = "out", Optional ByVal DownloadDate As String = "2024-03-07 10:00:00") As DeviceLogs
        Return New DeviceLogs With {.DeviceId = DeviceId, .DeviceEmpCode = Code, .LogDateInString = LogDate, .DeviceDirection = Direction,
                                    .DownloadDate = DownloadDate, .WorkCode = "0", .PunchDirectionId = "1", .VerifyMode = "15"}
    End Function

    Private Shared Function Store(ByVal Log As DeviceLogs) As String
        Dim objError As New ErrorObj
        ' The returned message is "" when the punch was stored and "duplicate" when an equal punch
        ' already exists, as the tests below show.
        DeviceManagement.AddDeviceLogs(Log, objError)
        Return objError.Message
    End Function

    Private Shared Function StoreForWeb(ByVal Log As DeviceLogs) As String
        Dim objError As New ErrorObj
        DeviceManagement.AddDeviceLogsForWeb(Log, objError)
        Return objError.Message
    End Function

    ''' <summary>A pushed line: code, date, in/out field, field 3, ending in a line break.</summary>
    Private Shared Function Line(ByVal Code As String, ByVal LogDate As String, Optional ByVal InOut As String = "0", Optional ByVal Field3 As String = "1") As String
        ' Fields are tab separated and each line ends in a line feed, so several calls can be
        ' concatenated into one upload.
        Return String.Join(vbTab, {Code, LogDate, InOut, Field3}) & vbLf
    End Function

    Private Shared Function StoreStream(ByVal DeviceId As Integer, ByRef Data As String, Optional ByRef Dirty As Boolean = False) As String
        Dim objError As New ErrorObj
        ' Data and Dirty are passed on by reference; the tests read Dirty as True after lines were
        ' stored, and each call gets a fresh ParallelDatabaseDetails.
        DeviceManagement.AddDeviceLogsForWebMonthwise(DeviceId, Data, Dirty, objError, New ParallelDatabaseDetails)
        Return objError.Message
    End Function

#Region "Device logs"
    <Fact>
    Public Sub AddDeviceLogs_StoresPunchesInTheirMonthTable()
        WithDevices()
        Assert.Equal("", Store(Punch(3, "7", "2024-03-05 09:00:00")))
        Assert.Equal("", Store(Punch(6, "7", "2024-03-05 12:00:00", "out")))
        ' Device 3 forces Direction to in, while C1 keeps the punch's own out, C4 its
        ' PunchDirectionId 1 and C5 its VerifyMode 15; device 6 keeps out in Direction.
        Assert.Equal("3 in out 1 15 0|6 out out 1 15 0", S("select group_concat(cast(DeviceId as int)||' '||Direction||' '||C1||' '||C4||' '||C5||' '||WorkCode,'|') from (select * from DeviceLogs_3_2024 order by LogDate)"))
        ' The last download date written for the device is the punch's log date, 12:00 on the 5th,
        ' not its DownloadDate on the 7th.
        Assert.Equal("2024-03-05 12:00:00", S("select LastLogDownloadDate||'' from Devices where DeviceId=6"))
    End Sub

    <Fact>
    Public Sub AddDeviceLogsForWeb_StoresPunchesInTheirMonthTable()
        WithDevices()
        ' The apostrophe in the code is stored unchanged, as the UserId column below shows.
        Assert.Equal("", StoreForWeb(Punch(3, "O'9", "2024-04-05 09:00:00")))
        Assert.Equal("", StoreForWeb(Punch(6, "O'9", "2024-04-05 12:00:00", "out")))
        Assert.Equal("3 O'9 in out 1 15|6 O'9 out out 1 15", S("select group_concat(cast(DeviceId as int)||' '||UserId||' '||Direction||' '||C1||' '||C4||' '||C5,'|') from (select * from DeviceLogs_4_2024 order by LogDate)"))
        ' Only device 3's date is checked here, and it too holds the punch's log date.
        Assert.Equal("2024-04-05 09:00:00", S("select LastLogDownloadDate||'' from Devices where DeviceId=3"))
    End Sub

    <Fact>
    Public Sub AddDeviceLogsForWebMonthwise_StoresEachLineAndAddsUnknownEmployees()
        WithDevices()
        Dim Dirty As Boolean
        ' On inout device 6, in/out field 0 is stored as in and 1 as out; C4 takes that raw field
        ' and C5 the fourth field.
        Assert.Equal("", StoreStream(6, Line("11", "2024-05-02 08:00:00", "0", "1") & Line("12", "2024-05-02 17:00:00", "1", "4"), Dirty))
        Assert.True(Dirty)
        Assert.Equal("11 in in 0 1|12 out out 1 4", S("select group_concat(UserId||' '||Direction||' '||C1||' '||C4||' '||C5,'|') from (select * from DeviceLogs_5_2024 order by LogDate)"))
        ' Device codes 11 and 12 had no employee, so each gets one whose name, code and device
        ' code are the device code, with RecordStatus 1.
        Assert.Equal("11 11 11 1|12 12 12 1", S("select group_concat(EmployeeName||' '||EmployeeCode||' '||EmployeeCodeInDevice||' '||RecordStatus,'|') from (select * from Employees order by EmployeeId)"))
        ' A date that cannot be read stops the upload; the lines before it stay stored.
        Dim Message As String = StoreStream(6, Line("13", "2024-05-03 08:00:00") & Line("14", "not a date") & Line("15", "2024-05-03 09:00:00"))
        ' The message starts with the upload's prefix and quotes the text that could not be read
        ' as a date.
        Assert.StartsWith("AddDeviceLogsToDB Web: ", Message)
        Assert.Contains("not a date", Message)
        Assert.Equal("11,12,13", S("select group_concat(UserId) from (select UserId from DeviceLogs_5_2024 order by LogDate)"))
    End Sub

    <Fact>
    Public Sub GetDeviceLogList_ListsAMonthsPunchesWithTheirDevice()
        WithDevices()
        Store(Punch(3, "7", "2024-03-05 09:00:00"))
        Store(Punch(6, "8", "2024-03-05 12:00:00"))
        Store(Punch(6, "9", "2024-03-06 12:00:00"))
        Dim View As DataView = Nothing, objError As New ErrorObj
        ' Month "3" and year "2024" pick DeviceLogs_3_2024; device "0" lists the punches of all
        ' devices, each with its device's short name.
        DeviceManagement.GetDeviceLogList(View, "3", "2024", "0", objError, "", "")
        Assert.Equal("7 GI|8 GB|9 GB", Rows(View, "UserId", "DeviceSName"))
        ' With device 6 and the extra condition on dl.UserId only punch 8 remains, and the view
        ' then also carries the device's SerialNumber.
        DeviceManagement.GetDeviceLogList(View, "3", "2024", "6", objError, "", "dl.UserId<>'9'")
        Assert.Equal("8 GB SN6", Rows(View, "UserId", "DeviceSName", "SerialNumber"))
        Assert.Equal("", objError.Message)
    End Sub

    <Fact>
    Public Sub GetDeviceLogList1_PagesThePunchesNewestDownloadFirst()
        WithDevices()
        Store(Punch(3, "7", "2024-03-05 09:00:00", , "2024-03-05 10:00:00"))
        Store(Punch(3, "8", "2024-03-05 09:00:00", , "2024-03-06 10:00:00"))
        Store(Punch(6, "9", "2024-03-05 09:00:00", , "2024-03-07 10:00:00"))
        Dim View As DataView = Nothing, objError As New ErrorObj
        ' The three punches differ only in download date, so the order seen, 9 (downloaded the
        ' 7th) before 8 (the 6th), comes from sorting on it newest first.
        DeviceManagement.GetDeviceLogList1(View, "3", "2024", "0", objError, 1, 2, 2)
        Assert.Equal("9 GB|8 GI", Rows(View, "UserId", "DeviceSName"))
        ' The second page holds the one remaining punch, 7, which was downloaded earliest.
        DeviceManagement.GetDeviceLogList1(View, "3", "2024", "0", objError, 2, 2, 1)
        Assert.Equal("7 GI", Rows(View, "UserId", "DeviceSName"))
        ' Device "3" limits the page to that device's punches, again with the newest download
        ' first.
        DeviceManagement.GetDeviceLogList1(View, "3", "2024", "3", objError, 1, 2, 2)
        Assert.Equal("8|7", Rows(View, "UserId"))
        Assert.Equal("", objError.Message)
    End Sub

    <Fact>
    Public Sub GetDevicesCount_CountsAMonthsPunches()
        WithDevices()
        Store(Punch(3, "7", "2024-03-05 09:00:00"))
        Store(Punch(6, "7", "2024-03-05 12:00:00"))
        ' The count comes back as a Long; March has two punches and April none.
        Assert.Equal(2L, DeviceManagement.GetDevicesCount("3", "2024"))
        Assert.Equal(0L, DeviceManagement.GetDevicesCount("4", "2024"))
    End Sub

    <Fact>
    Public Sub GetLastDirection_FollowsTheCountOfTheDaysEarlierPunches()
        WithDevices()
        Store(Punch(3, "7", "2024-03-05 09:00:00"))
        Store(Punch(6, "7", "2024-03-05 12:00:00"))
        Dim objError As New ErrorObj
        ' At 10:00 one punch, from 09:00, precedes it and gives in; at 13:00 two precede it and
        ' give out.
        Assert.Equal("in", DeviceManagement.GetLastDirection(#3/5/2024 10:00:00 AM#, "7", objError))
        Assert.Equal("out", DeviceManagement.GetLastDirection(#3/5/2024 1:00:00 PM#, "7", objError))
        ' Punches in the shared DeviceLogs table are counted instead of the month's.
        TestDatabase.Execute("insert into DeviceLogs(DeviceId,UserId,LogDate) values (3,'8','2024-03-05 08:00:00')")
        Store(Punch(3, "8", "2024-03-05 09:00:00"))
        Store(Punch(6, "8", "2024-03-05 09:30:00"))
        ' Employee 8 has two month-table punches before 10:00, which would give out, but the
        ' single shared-table row gives in.
        Assert.Equal("in", DeviceManagement.GetLastDirection(#3/5/2024 10:00:00 AM#, "8", objError))
        Assert.Equal("", objError.Message)
    End Sub

    <Fact>
    Public Sub StoredDirectionFollowsTheDeviceType()
        WithDevices()
        For DeviceId = 3 To 6
            ' Device 4 is given in and the others out, so a fixed-direction device is seen to
            ' override the punch; codes 13-16, 23-26 and 33-36 tell the three writers apart.
            Store(Punch(DeviceId, "1" & DeviceId, "2024-03-05 09:00:00", If(DeviceId = 4, "in", "out")))
            StoreForWeb(Punch(DeviceId, "2" & DeviceId, "2024-03-05 09:00:00", If(DeviceId = 4, "in", "out")))
            StoreStream(DeviceId, Line("3" & DeviceId, "2024-03-05 09:00:00", If(DeviceId = 4, "0", "1")))
        Next
        ' in and out devices fix the direction, altinout leaves it blank, inout keeps the punch's own.
        For Each Writer In {"1", "2", "3"}
            ' UserId like '1_' picks the two-character codes one writer made, one per device,
            ' ordered from device 3 to 6.
            Assert.Equal("in,out,,out", S("select group_concat(Direction) from (select Direction from DeviceLogs_3_2024 where UserId like '" & Writer & "_' order by DeviceId)"))
        Next
    End Sub

    <Fact>
    Public Sub DuplicatePunchesAreNotStoredTwice()
        WithDevices()
        Assert.Equal("", Store(Punch(3, "7", "2024-03-05 09:00:00")))
        ' The same employee and time on another device still counts as a duplicate, so the device
        ' is not part of the comparison.
        Assert.Equal("duplicate", Store(Punch(6, "7", "2024-03-05 09:00:00")))
        Assert.Equal("", StoreForWeb(Punch(3, "8", "2024-03-05 09:00:00")))
        Assert.Equal("duplicate", StoreForWeb(Punch(3, "8", "2024-03-05 09:00:00")))
        Dim Dirty As Boolean
        ' The repeated line for 9 and the already stored punch for 7 are skipped without any
        ' message, and Dirty is still set.
        Assert.Equal("", StoreStream(3, Line("9", "2024-03-05 09:00:00") & Line("9", "2024-03-05 09:00:00") & Line("7", "2024-03-05 09:00:00"), Dirty))
        Assert.True(Dirty)
        ' Each employee has exactly one row, all on device 3, the device that stored each of them
        ' first.
        Assert.Equal("7 3,8 3,9 3", S("select group_concat(UserId||' '||cast(DeviceId as int)) from (select * from DeviceLogs_3_2024 order by UserId)"))
        ' A punch already in the shared DeviceLogs table counts as a duplicate too.
        TestDatabase.Execute("insert into DeviceLogs(DeviceId,UserId,LogDate) values (3,'7','2024-06-01 08:00:00')")
        Assert.Equal("duplicate", Store(Punch(3, "7", "2024-06-01 08:00:00")))
        Assert.Equal("duplicate", StoreForWeb(Punch(3, "7", "2024-06-01 08:00:00")))
        ' The duplicate is found before a June month table would be made, so none is created.
        Assert.Equal("0", S("select count(*) from sqlite_master where name='DeviceLogs_6_2024'"))
    End Sub

    <Fact>
    Public Sub MonthTablesAreCreatedWhenAbsent()
        WithDevices()
        ' The table's month and year come from the punch's own date, so the last second of January
        ' stays in January and the first second of February starts February's table.
        Store(Punch(3, "7", "2025-01-31 23:59:59"))
        StoreForWeb(Punch(3, "7", "2025-02-01 00:00:00"))
        StoreStream(3, Line("7", "2024-11-30 08:00:00") & Line("7", "2024-12-01 08:00:00") & Line("8", "2024-12-02 08:00:00"))
        ' This punch goes into the January table that the first call created.
        Store(Punch(3, "8", "2025-01-02 08:00:00"))
        ' The month is not zero-padded; a table made once is used for the month's later punches.
        Assert.Equal("DeviceLogs_11_2024,DeviceLogs_12_2024,DeviceLogs_1_2025,DeviceLogs_2_2025",
                     S("select group_concat(name) from (select name from sqlite_master where type='table' and name like 'DeviceLogs!_%' escape '!' order by name)"))
        ' The escaped underscore in the name pattern above keeps out the shared DeviceLogs table,
        ' and '1' sorts before '_', so DeviceLogs_11 comes before DeviceLogs_1_; December holds
        ' punches 7 and 8 from one upload and January two punches.
        Assert.Equal("2 2", S("select (select count(*) from DeviceLogs_12_2024)||' '||(select count(*) from DeviceLogs_1_2025)"))
    End Sub

#End Region

#Region "Employees and their bio data"
    ''' <summary>Employees 1 (Asha, E101, device code 101) and 2 (Ravi, E102, 102) with bio data,
    ''' and 3 (Mala, E103, 103) without.</summary>
    Private Shared Sub WithEmployees()
        TestDatabase.CreateUpgraded()
        ' Employee 3 has empty designation, card, password and group, and employee 2 has a
        ' fingerprint but no face; the count and detail tests rely on both.
        TestDatabase.Execute("insert into Employees(EmployeeId,EmployeeName,EmployeeCode,EmployeeCodeInDevice,CompanyId,DepartmentId,CategoryId,Designation,Status,RecordStatus,EmployeeRFIDNumber,EmployeeDevicePassword,EmployeeDeviceGroup) values " &
            "(1,'Asha','E101','101',1,1,1,'Clerk','Working',1,'RF1','11','1'),(2,'Ravi','E102','102',1,1,1,'Driver','Working',1,'RF2','22','2'),(3,'Mala','E103','103',1,1,1,'','Working',1,'','','');" &
            "insert into EmployeesBio(EmployeeId,BioType,BioVersion,BioId,Bio) values (1,'Fingerprint','10',0,'F10'),(1,'Fingerprint','10',1,'F11'),(1,'Face','7',0,'FACE1'),(2,'Fingerprint','10',0,'F20')")
    End Sub

    Private Shared Function Credentials(ByVal EmployeeId As Integer) As String
        ' Name, password, card and group are joined by spaces, so an empty field leaves two spaces
        ' together, as in "Mala  RF8 ".
        Return S("select EmployeeName||' '||EmployeeDevicePassword||' '||EmployeeRFIDNumber||' '||EmployeeDeviceGroup from Employees where EmployeeId=" & EmployeeId)
    End Function

    Private Shared Function Bios(ByVal EmployeeId As Integer) As String
        ' BioType descending puts Fingerprint rows before Face, then rows go by version and id; an
        ' employee with no rows gives "".
        Return S("select group_concat(BioType||' '||BioVersion||' '||BioId||' '||Bio,'|') from (select * from EmployeesBio where EmployeeId=" & EmployeeId & " order by BioType desc,BioVersion,BioId)")
    End Function

    <Fact>
    Public Sub AddEmployeeBio_StoresBioDataAndCreatesUnknownEmployees()
        WithEmployees()
        Dim Name As String = "", objError As New ErrorObj
        ' Password "pw", card "CARD" and Group 3 go onto employee 1, and the employee's name is
        ' returned through Name.
        DeviceManagement.AddEmployeeBio(New EmployeeBio With {.EmployeeCodeInDevice = "101", .BioType = "Face", .BioVersion = "7", .BioId = 0, .Bio = "FACE2", .Group = 3}, "pw", "CARD", Name, objError)
        Assert.Equal("Asha", Name)
        Assert.Equal("Asha pw CARD 3", Credentials(1))
        ' The face row for employee 1 decrypts to the value just given, so the template is stored
        ' in its encrypted form.
        Assert.Equal("FACE2", Encryption64.Decrypt(S("select Bio from EmployeesBio where EmployeeId=1 and BioType='Face'"), "<ENCRYPTION_KEY>"))
        DeviceManagement.AddEmployeeBio(New EmployeeBio With {.EmployeeCodeInDevice = "104", .BioType = "Fingerprint", .BioVersion = "10", .BioId = 2, .Bio = "F42", .Group = 1}, "", "", Name, objError)
        ' Device code 104 had no employee, so employee 4 is created with that code as its code,
        ' device code and name, and RecordStatus 1.
        Assert.Equal("104 104 104 1", S("select EmployeeCode||' '||EmployeeCodeInDevice||' '||EmployeeName||' '||RecordStatus from Employees where EmployeeId=4"))
        Assert.Equal("Fingerprint 10 2 F42", Bios(4))
        Assert.Equal("", objError.Message)
        ' An employee that cannot be added gets nothing, and no other employee gets its data.
        TestDatabase.Execute("CREATE UNIQUE INDEX EmployeeCodes ON Employees(EmployeeCode); INSERT INTO Employees(EmployeeName,EmployeeCode,EmployeeCodeInDevice,RecordStatus) VALUES('Gone','105','105',0)")
        DeviceManagement.AddEmployeeBio(New EmployeeBio With {.EmployeeCodeInDevice = "105", .BioType = "Fingerprint", .BioVersion = "10", .BioId = 3, .Bio = "F53", .Group = 1}, "", "", Name, objError)
        Assert.NotEqual("", objError.Message)
        ' Employee 4, the last one added, still has only its own template after the failed call.
        Assert.Equal("Fingerprint 10 2 F42", Bios(4))
    End Sub

    <Fact>
    Public Sub SaveEmployeeBio_StoresCredentialsAndTemplates()
        WithEmployees()
        Dim objError As New ErrorObj
        ' Fingerprints take ids 0 and 1 from their position in the list, the face takes id 0, and
        ' all are stored under version "10".
        DeviceManagement.SaveEmployeeBio(3, "33", "RF3", 4, New ArrayList From {"F30", "F31"}, "FACE3", "10", objError)
        Assert.Equal("Mala 33 RF3 4", Credentials(3))
        Assert.Equal("Fingerprint 10 0 F30|Fingerprint 10 1 F31|Face 10 0 FACE3", Bios(3))
        ' From one sensor only the first template is stored, under that id; "0", "" and 0 change nothing.
        DeviceManagement.SaveEmployeeBio(2, "0", "", 0, New ArrayList From {"F25", "F26"}, "", "10", objError, 5)
        Assert.Equal("Ravi 22 RF2 2", Credentials(2))
        ' F20 under id 0 is kept, F25 is stored under id 5, and F26 is dropped.
        Assert.Equal("Fingerprint 10 0 F20|Fingerprint 10 5 F25", Bios(2))
        Assert.Equal("", objError.Message)
    End Sub

    <Fact>
    Public Sub SaveEmployeeBioForWeb_StoresNameCredentialsAndTemplates()
        WithEmployees()
        Dim objError As New ErrorObj
        ' The apostrophe in the name is stored as given, and version "9" applies to both
        ' templates.
        DeviceManagement.SaveEmployeeBioForWeb(3, "Mala O'Neil", "33", "RF3", 4, New ArrayList From {"F30"}, "FACE3", "9", objError)
        Assert.Equal("Mala O'Neil 33 RF3 4", Credentials(3))
        Assert.Equal("Fingerprint 9 0 F30|Face 9 0 FACE3", Bios(3))
        ' An empty name, password "0", card "[0000000000]" and group 0 leave Asha's values as they
        ' were, and sensor id 1 replaces F11 with F19 while F10 and the face stay.
        DeviceManagement.SaveEmployeeBioForWeb(1, "", "0", "[0000000000]", 0, New ArrayList From {"F19"}, "", "10", objError, 1)
        Assert.Equal("Asha 11 RF1 1", Credentials(1))
        Assert.Equal("Fingerprint 10 0 F10|Fingerprint 10 1 F19|Face 7 0 FACE1", Bios(1))
        Assert.Equal("", objError.Message)
    End Sub

    <Fact>
    Public Sub UpdateEmployeeRFIDById_StoresTheCard()
        WithEmployees()
        Dim objError As New ErrorObj
        DeviceManagement.UpdateEmployeeRFIDById(1, "RF9", objError)
        DeviceManagement.UpdateEmployeeRFIDById(3, "RF8", objError)
        ' Only the card changes; Mala's password and group stay empty.
        Assert.Equal("Asha 11 RF9 1|Mala  RF8 ", Credentials(1) & "|" & Credentials(3))
        DeviceManagement.UpdateEmployeeRFIDById(2, "", objError)
        Assert.Equal("Please Enter RFID Card Number.", objError.Message)
        ' The refused call leaves Ravi's card RF2 in place.
        Assert.Equal("Ravi 22 RF2 2", Credentials(2))
    End Sub

    <Fact>
    Public Sub UpdateEmployeeGroupById_StoresTheGroup()
        WithEmployees()
        Dim objError As New ErrorObj
        DeviceManagement.UpdateEmployeeGroupById(1, "6", objError)
        DeviceManagement.UpdateEmployeeGroupById(3, "7", objError)
        ' Only the group changes; Mala's password and card stay empty.
        Assert.Equal("Asha 11 RF1 6|Mala   7", Credentials(1) & "|" & Credentials(3))
        ' An empty group gets the card validator's message.
        DeviceManagement.UpdateEmployeeGroupById(2, "", objError)
        Assert.Equal("Please Enter RFID Card Number.", objError.Message)
        Assert.Equal("Ravi 22 RF2 2", Credentials(2))
    End Sub

    <Fact>
    Public Sub GetEmployeeBioDetails_ListsWorkingEmployeesWithBioData()
        WithEmployees()
        ' Employee 2 is set to Resigned and Mala is given a face, so the list shows both who is
        ' left out and who is added.
        TestDatabase.Execute("update Employees set Status='Resigned' where EmployeeId=2;insert into EmployeesBio(EmployeeId,BioType,BioVersion,BioId,Bio) values (3,'Face','7',0,'FACE3')")
        Dim View As DataView = Nothing, objError As New ErrorObj
        DeviceManagement.GetEmployeeBioDetails(View, objError)
        ' The view is sorted here because the method's own row order is not part of what is
        ' checked.
        View.Sort = "EmployeeId"
        ' Ravi, now resigned, is missing, and company and department 1 show their short name
        ' Default; Mala's empty card, password and group show as blanks.
        Assert.Equal("101 Asha RF1 11 1 Default Default|103 Mala    Default Default", Rows(View, "EmployeeCodeInDevice", "EmployeeName", "EmployeeRFIDNumber", "EmployeeDevicePassword", "EmployeeDeviceGroup", "CompanySName", "DepartmentSName"))
        Assert.Equal("", objError.Message)
    End Sub

    <Fact>
    Public Sub GetEmployeeBioDetailsByEmployeeId_ListsOneEmployeesTemplates()
        WithEmployees()
        Dim List As New ArrayList, objError As New ErrorObj
        DeviceManagement.GetEmployeeBioDetailsByEmployeeId(List, 1, objError)
        ' The list is not cleared between calls, so employee 2's template follows employee 1's
        ' three.
        DeviceManagement.GetEmployeeBioDetailsByEmployeeId(List, 2, objError)
        Assert.Equal("Fingerprint 10 0 F10|Fingerprint 10 1 F11|Face 7 0 FACE1|Fingerprint 10 0 F20",
                     String.Join("|", List.Cast(Of EmployeeBio).Select(Function(b) b.BioType & " " & b.BioVersion & " " & b.BioId & " " & b.Bio)))
        Assert.Equal("", objError.Message)
    End Sub

    <Fact>
    Public Sub GetFpAndFaceServerCount_CountsAnEmployeesTemplates()
        WithEmployees()
        Dim Fp As String = "", Face As String = "", objError As New ErrorObj
        DeviceManagement.getFpAndFaceServerCount("101", Fp, Face, objError)
        ' Both counts come back as strings; device code 101 has two fingerprints and one face.
        Assert.Equal("2 1", Fp & " " & Face)
        DeviceManagement.getFpAndFaceServerCount("102", Fp, Face, objError)
        ' An employee with no face gets "0", not an empty string.
        Assert.Equal("1 0", Fp & " " & Face)
        Assert.Equal("", objError.Message)
    End Sub

    <Fact>
    Public Sub GetEmpNameByEmpDeviceCode_GivesTheName()
        WithEmployees()
        Dim Name1 As String = "", Name2 As String = "", objError As New ErrorObj
        DeviceManagement.GetEmpNameByEmpDeviceCode("101", Name1, objError)
        DeviceManagement.GetEmpNameByEmpDeviceCode("102", Name2, objError)
        Assert.Equal("Asha Ravi", Name1 & " " & Name2)
        Assert.Equal("", objError.Message)
    End Sub

    <Fact>
    Public Sub GetEmpNameByEmpCode_GivesTheName()
        WithEmployees()
        Dim Name1 As String = "", Name2 As String = "", objError As New ErrorObj
        DeviceManagement.GetEmpNameByEmpCode("E101", Name1, objError)
        DeviceManagement.GetEmpNameByEmpCode("E103", Name2, objError)
        Assert.Equal("Asha Mala", Name1 & " " & Name2)
        ' A code made only of a space is refused with ValidateEmpCode's message.
        DeviceManagement.GetEmpNameByEmpCode(" ", Name1, objError)
        Assert.Equal("Please Enter Employee Code.", objError.Message)
    End Sub

    <Fact>
    Public Sub GetEmpFPByEmpDeviceCode_JoinsTheFingerprintTemplatesOfAVersion()
        WithEmployees()
        Dim Fp As String = "", FpId As String = "", objError As New ErrorObj
        DeviceManagement.GetEmpFPByEmpDeviceCode("101", Fp, FpId, objError, "10")
        ' Templates and their ids are each followed by a comma, and only rows of version "10" are
        ' read.
        Assert.Equal("F10,F11, 0,1,", Fp & " " & FpId)
        ' Both outputs are emptied so that the second call's result is read on its own.
        Fp = "" : FpId = ""
        DeviceManagement.GetEmpFPByEmpDeviceCode("102", Fp, FpId, objError, "10")
        Assert.Equal("F20, 0,", Fp & " " & FpId)
        Assert.Equal("", objError.Message)
    End Sub

    <Fact>
    Public Sub GetEmpRFIDAndGroupByEmpId_GivesCardAndGroup()
        WithEmployees()
        Dim Card As String = "", Group As String = "", objError As New ErrorObj
        DeviceManagement.GetEmpRFIDAndGroupByEmpId(1, Card, Group, objError)
        Assert.Equal("RF1 1", Card & " " & Group)
        DeviceManagement.GetEmpRFIDAndGroupByEmpId(2, Card, Group, objError)
        Assert.Equal("RF2 2", Card & " " & Group)
        Assert.Equal("", objError.Message)
    End Sub

    <Fact>
    Public Sub GetEmpDetailsByEmpDeviceCode_GivesNameCompanyDepartmentDesignationAndStatus()
        WithEmployees()
        Dim Emp1 As New Employee, Emp2 As New Employee, objError As New ErrorObj
        DeviceManagement.GetEmpDetailsByEmpDeviceCode("101", Emp1, objError)
        DeviceManagement.GetEmpDetailsByEmpDeviceCode("102", Emp2, objError)
        ' Company and department give their short names, and designation and status come from the
        ' employee row.
        Assert.Equal("Asha Default Default Clerk Working|Ravi Default Default Driver Working",
                     String.Join("|", {Emp1, Emp2}.Select(Function(e) String.Join(" ", {e.EmployeeName, e.CompanySName, e.DepartmentSName, e.Designation, e.Status}))))
        Assert.Equal("", objError.Message)
    End Sub

    <Fact>
    Public Sub GetEmpDetailsByEmpCode_GivesTheDeviceUserOfAnEmployeeWithBioData()
        WithEmployees()
        Dim User1 As New DeviceUser, User2 As New DeviceUser, objError As New ErrorObj
        ' The lookup is given "101", the device code, while the employee codes are E101 and E102.
        DeviceManagement.GetEmpDetailsByEmpCode("101", User1, objError)
        DeviceManagement.GetEmpDetailsByEmpCode("102", User2, objError)
        ' Each user's pin is the device code, and both users get the privilege "Normal User".
        Assert.Equal("Asha 101 Normal User|Ravi 102 Normal User",
                     String.Join("|", {User1, User2}.Select(Function(u) u.UserName & " " & u.UserPin & " " & u.Privilege)))
        Assert.Equal("", objError.Message)
    End Sub

    <Fact>
    Public Sub GetEmployeeIdByEmployeeDeviceCode_GivesTheId()
        WithEmployees()
        Dim Id1, Id2 As Integer
        DeviceManagement.GetEmployeeIdByEmployeeDeviceCode("101", Id1)
        DeviceManagement.GetEmployeeIdByEmployeeDeviceCode("103", Id2)
        ' The ids come back through the ByRef argument; employee 3 is found even though it has no
        ' bio data.
        Assert.Equal("1 3", Id1 & " " & Id2)
        DatabaseConnection.UnloadDB(True)
    End Sub

    <Fact>
    Public Sub GetEmployeeIdbyDeviceCodeForWeb_FindsOrCreatesTheEmployee()
        WithEmployees()
        Dim Id As Integer, Name As String = "", CompanyId As Integer, objError As New ErrorObj
        DeviceManagement.getEmployeeIdbyDeviceCodeForWeb("102", 1, Id, objError, Name, CompanyId)
        Assert.Equal("2 Ravi 1", Id & " " & Name & " " & CompanyId)
        DeviceManagement.getEmployeeIdbyDeviceCodeForWeb("A7", 1, Id, objError, Name, CompanyId)
        ' Device code A7 had no employee, so employee 4 is created for it.
        Assert.Equal(4, Id)
        ' A7 is split as BreakStringIntoStringandNumber splits codes, into StringCode A and
        ' NumericCode 7, and the new row gets RecordStatus 1 and the DOJ shown.
        Assert.Equal("A7 A7 A7 A 7 1 1900-01-01 00:00:00", S("select EmployeeName||' '||EmployeeCode||' '||EmployeeCodeInDevice||' '||StringCode||' '||cast(NumericCode as int)||' '||RecordStatus||' '||DOJ from Employees where EmployeeId=4"))
        Assert.Equal("", objError.Message)
    End Sub

    <Fact>
    Public Sub DeleteEmployeeFpByEmployeeId_LeavesTheFace()
        WithEmployees()
        Dim objError As New ErrorObj
        DeviceManagement.DeleteEmployeeFpByEmployeeId(1, objError)
        DeviceManagement.DeleteEmployeeFpByEmployeeId(2, objError)
        ' Only the fingerprint rows are deleted; employee 2 had no face, so nothing remains and
        ' Bios gives "".
        Assert.Equal("Face 7 0 FACE1", Bios(1))
        Assert.Equal("", Bios(2))
        Assert.Equal("", objError.Message)
    End Sub

    <Fact>
    Public Sub ValidateEmpCode_AsksForACode()
        ' Spaces alone count as no code, and a filled code gives "".
        Assert.Equal("Please Enter Employee Code.", DeviceManagement.ValidateEmpCode("  "))
        Assert.Equal("", DeviceManagement.ValidateEmpCode("E101"))
    End Sub
#End Region

#Region "Log-record export format"
    ''' <summary>All the outputs of GetLogRecordsFormatSettings joined with "|".</summary>
    Private Shared Function ReadFormat(ByRef Message As String) As String
        Dim Status, SqlStatus, MSAccessStatus, OracleStatus As Boolean
        ' V(27) holds 28 strings, which fill, in order, the 28 string outputs between Status and
        ' the three database flags.
        Dim V(27) As String
        Dim objError As New ErrorObj
        DeviceManagement.GetLogRecordsFormatSettings(Status, V(0), V(1), V(2), V(3), V(4), V(5), V(6), V(7), V(8), V(9), V(10), V(11), V(12), V(13), V(14), V(15), V(16),
            V(17), V(18), V(19), V(20), V(21), V(22), V(23), V(24), V(25), V(26), V(27), SqlStatus, MSAccessStatus, OracleStatus, objError)
        Message = objError.Message
        ' Booleans join as True or False, so the expected strings list Status, the 28 values, then
        ' SqlStatus, MSAccessStatus and OracleStatus in that order.
        Return Status & "|" & String.Join("|", V) & "|" & SqlStatus & "|" & MSAccessStatus & "|" & OracleStatus
    End Function

    Private Shared Function Settings(ByVal Extension As String, ByVal Field1 As String, ByVal Field2 As String, ByVal InValue As String, ByVal OutValue As String) As FormatSettings
        ' Only the first two data fields are set; the rest stay Nothing and read back empty after
        ' saving, as the next test shows.
        Return New FormatSettings With {.UploadlogToTxtFile = True, .FileName = "yyyyMMdd", .PrefixFileName = "AT", .FileExtenstion = Extension, .FieldSeperator = "Tab",
            .Field_1_Name = Field1, .Field_2_Name = Field2, .Field_1_Format = "6", .Field_2_Format = "HH:mm", .Out_Dir_lbl_Name = "lbl", .Out_Dir_txtBox_name = "txt",
            .In_Dir_txtbox_Value = InValue, .Out_Dir_txtbox_Value = OutValue, .MSAccessStatus = True}
    End Function

    <Fact>
    Public Sub GetLogRecordsFormatSettings_ReadsTheRowWithDefaultsForNulls()
        TestDatabase.CreateUpgraded()
        Dim Message As String = Nothing
        ' The upgraded database already holds one LogRecordFormat row, and here it is read as
        ' stored.
        Assert.Equal("True|dd-MM-yyyy||dat|Tab|Employee code|Punch DateTime|Device Id|Direction|None|None|None||NONE|9|dd-MMM-yyyy HH:mm:ss|9|0||||||lbl_Out_Dir4|txt_OutDirSymbol4|0|1|3|2|False|False|False", ReadFormat(Message))
        TestDatabase.Execute("update LogRecordFormat set Status=null,FileName=null,FileFormat=null,Separator=null,DataField1=null,Format1=null")
        ' A NULL Status still reads True, and a NULL file name, format, separator and first field
        ' read as yyyyMMdd, txt, Space and NONE.
        Assert.StartsWith("True|yyyyMMdd||txt|Space|NONE|Punch DateTime|", ReadFormat(Message))
        Assert.Equal("", Message)
        TestDatabase.Execute("delete from LogRecordFormat")
        ReadFormat(Message)
        ' With no row, the message is set in place of values; its double space is part of the
        ' text.
        Assert.Equal("LogFormat  Setting Details Is Missing In Database", Message)
    End Sub

    <Fact>
    Public Sub SaveFormatSettings_KeepsOneRowWithTheLastSettings()
        TestDatabase.CreateUpgraded()
        Dim objError As New ErrorObj, Message As String = Nothing
        DeviceManagement.SaveFormatSettings(Settings("txt", "Employee code", "Direction", "I", "O"), objError)
        ' MSAccessStatus set to True comes back True with the other two flags False, and the unset
        ' fields come back empty.
        Assert.Equal("True|yyyyMMdd|AT|txt|Tab|Employee code|Direction||||||||6|HH:mm||||||||lbl|txt|I|O|||False|True|False", ReadFormat(Message))
        DeviceManagement.SaveFormatSettings(Settings("csv", "Device Id", "Punch DateTime", "", ""), objError)
        Assert.StartsWith("True|yyyyMMdd|AT|csv|Tab|Device Id|Punch DateTime|", ReadFormat(Message))
        ' Saving again replaces the values rather than adding a second row.
        Assert.Equal("1", S("select count(*) from LogRecordFormat"))
        ' A bad setting is refused with its message and nothing is written.
        DeviceManagement.SaveFormatSettings(Settings("html", "Employee code", "Direction", "I", "O"), objError)
        Assert.Equal("File Extension Length must not be greater than 3", objError.Message)
        ' The refused save leaves the previous csv row untouched.
        Assert.Equal("csv", S("select FileFormat from LogRecordFormat"))
    End Sub

    <Fact>
    Public Sub FormatValidationGivesItsMessages()
        Dim objError As New ErrorObj
        ' Each failing case breaks one rule, and objError carries that rule's message.
        Assert.False(DeviceManagement.Validation(Settings("", "Employee code", "Direction", "I", "O"), objError))
        Assert.Equal("Please Enter File Extension.", objError.Message)
        Assert.False(DeviceManagement.Validation(Settings("html", "Employee code", "Direction", "I", "O"), objError))
        Assert.Equal("File Extension Length must not be greater than 3", objError.Message)
        Assert.False(DeviceManagement.Validation(Settings("txt", "Direction", "Direction", "I", "O"), objError))
        Assert.Equal("Please Select  distinct DIRECTION Data field.", objError.Message)
        Assert.True(DeviceManagement.Validation(Settings("txt", "Employee code", "Direction", "I", "O"), objError))
        ' A passing validation clears the message left by the previous failure.
        Assert.Equal("", objError.Message)
        ' When Direction is one of the fields, both the in and out values are required; with no
        ' Direction field, blank values pass.
        Assert.False(DeviceManagement.ValidateForDistinctDataFieldName(Settings("txt", "Employee code", "Direction", "I", ""), objError))
        Assert.Equal("In Direction Field Vlaue or Out Direction field Value Cannot be Blank.", objError.Message)
        Assert.True(DeviceManagement.ValidateForDistinctDataFieldName(Settings("txt", "Employee code", "Device Id", "", ""), objError))
    End Sub

    <Fact>
    Public Sub GetFieldValueBySequenceNumber_ReadsAFieldsFormat()
        TestDatabase.CreateUpgraded()
        Dim Value1 As String = "", Value2 As String = "", objError As New ErrorObj
        DeviceManagement.GetFieldValueBySequenceNumber("2", Value1, objError)
        DeviceManagement.GetFieldValueBySequenceNumber("4", Value2, objError)
        ' Sequence 2 gives the date-time format and sequence 4 gives "0".
        Assert.Equal("dd-MMM-yyyy HH:mm:ss|0", Value1 & "|" & Value2)
        DeviceManagement.GetFieldValueBySequenceNumber("1 or 1=1", Value1, objError)
        ' A sequence number that is not a plain number is refused with its own message.
        Assert.Equal("Invalid sequence number.", objError.Message)
    End Sub

    <Fact>
    Public Sub GetTableName_ReadsTableNameTxtOrFallsBack()
        Dim File As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TableName.txt"), Name As String = Nothing
        DeviceManagement.GetTableName(Name)
        ' With no TableName.txt in the base directory, the name falls back to LogRecords.
        Assert.Equal("LogRecords", Name)
        Try
            IO.File.WriteAllLines(File, {"PunchRecords", "Other"})
            DeviceManagement.GetTableName(Name)
            ' Only the first line of the file is used.
            Assert.Equal("PunchRecords", Name)
        Finally
            ' The file is deleted in Finally so that later tests see the fallback.
            IO.File.Delete(File)
        End Try
    End Sub

    <Fact>
    Public Sub GetMDBFileLocation_ReadsItsSecondLineOrFallsBack()
        ' The code joins the base directory and the name without a separator (on the program's own
        ' hosts the base directory ends in one), so the file goes where that joined path points.
        Dim File As String = AppDomain.CurrentDomain.BaseDirectory & "MDBDatabaseSettings.txt", Name As String = Nothing
        DeviceManagement.GetMDBFileLocation(Name)
        Assert.Equal("DB_Downloader.mdb", Name)
        Try
            IO.File.WriteAllLines(File, {"True", "Mirror.mdb"})
            DeviceManagement.GetMDBFileLocation(Name)
            ' The second line is used when the first line is True.
            Assert.Equal("Mirror.mdb", Name)
            IO.File.WriteAllLines(File, {"yes", "Mirror.mdb"})
            DeviceManagement.GetMDBFileLocation(Name)
            ' Any other first line, here "yes", gives the fallback name.
            Assert.Equal("DB_Downloader.mdb", Name)
        Finally
            IO.File.Delete(File)
        End Try
    End Sub
#End Region

End Class
