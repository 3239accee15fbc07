Imports eTimeTrackLiteLibrary.Manage.DeviceManagement

''' <summary>
''' The device jobs of DeviceManagement (devices, status, commands and logs, push bookkeeping), each run
''' from its entry method on a database brought to 6.6.
''' </summary>
Public Class DeviceManagementTests

    ''' <summary>
    ''' Builds a device that passes every check ValidateDevice makes: both names, a serial number,
    ''' an IP address for the Tcp/IP connection and a numeric CommKey. Callers then break or change
    ''' one field at a time. The direction defaults to "inout", which later decides how
    ''' UpdateDeviceById rewrites log directions.
    ''' </summary>
    Private Shared Function NewDevice(ByVal Name As String, ByVal Serial As String, Optional ByVal Direction As String = "inout") As Device
        Dim objDevice As New Device
        objDevice.DeviceFName = Name & " full"
        objDevice.DeviceSName = Name
        objDevice.SerialNumber = Serial
        objDevice.DeviceDirection = Direction
        objDevice.ConnectionType = "Tcp/IP"
        objDevice.IpAddress = "10.0.0.5"
        objDevice.CommKey = "0"
        objDevice.DeviceType = "Attendance"
        objDevice.DeviceLocation = "Hall " & Name
        Return objDevice
    End Function

    ''' <summary>Adds a device through AddDevice and returns its id.</summary>
    Private Shared Function Add(ByVal objDevice As Device) As Integer
        ' DeviceId is filled through the ByRef argument. The empty message asserted below is how
        ' AddDevice reports success.
        Dim DeviceId As Integer, objError As New ErrorObj
        AddDevice(DeviceId, objDevice, objError)
        Assert.Equal("", objError.Message)
        ' The new id is copied back into the caller's object so that later UpdateDeviceById calls
        ' address the stored row rather than id 0.
        objDevice.DeviceId = DeviceId
        Return DeviceId
    End Function

    ''' <summary>
    ''' A second, monthly log table with the DeviceLogs columns. Tests use it to show that a method
    ''' reaches log tables beyond DeviceLogs. The trailing semicolon lets further INSERT statements
    ''' be appended in one Execute call.
    ''' </summary>
    Private Const MonthTable As String = "CREATE TABLE DeviceLogs_3_2024 (DeviceLogId INTEGER PRIMARY KEY AUTOINCREMENT, DownloadDate DATETIME, DeviceId DOUBLE, " &
        "UserId TEXT, LogDate DATETIME, Direction TEXT, AttDirection TEXT, C1 TEXT, C2 TEXT, C3 TEXT, C4 TEXT, C5 TEXT, C6 TEXT, C7 TEXT, WorkCode TEXT);"

    ''' <summary>
    ''' Convert.ToString turns a DBNull or Nothing scalar into "", so a missing value compares as an
    ''' empty string.
    ''' </summary>
    Private Shared Function Column(ByVal Sql As String) As String
        Return Convert.ToString(TestDatabase.Scalar(Sql))
    End Function

#Region "Devices"

    <Fact>
    Public Sub AddDevice_StoresTheDeviceWithFreshStampsAndGetDeviceDetailsByIdReadsItBack()
        ' Every test starts with this call. Rows already present in the upgraded database are why
        ' later queries filter on DeviceId>2 to see only the devices a test adds.
        TestDatabase.CreateUpgraded()
        Dim A = NewDevice("Gate A", "SN-A"), B = NewDevice("Gate B", "SN-B", "in")
        B.ConnectionType = "USB" : B.IpAddress = "" : B.TimeZone = "60"
        Dim IdA = Add(A), IdB = Add(B)
        ' Ids are handed out consecutively, so the second add gets the first id plus one.
        Assert.Equal(IdA + 1, IdB)
        ' One concatenated string checks the values a device gets when it is added. A sets no
        ' TimeZone, so 330 here is the value a device gets without one. TransactionStamp and
        ' OpStamp start at 0 and LastPing starts at 1900-01-01.
        Assert.Equal("SN-A|0|0|1900-01-01 00:00:00|1|330|300", Column("select SerialNumber||'|'||TransactionStamp||'|'||OpStamp||'|'||LastPing||'|'||CAST(DownLoadType AS INT)||'|'||TimeZone||'|'||TimeOut from Devices where DeviceId=" & IdA))

        Dim Read As New Device, objError As New ErrorObj
        Read.DeviceId = IdB
        GetDeviceDetailsById(Read, objError)
        Assert.Equal("", objError.Message)
        ' B is USB with an empty IpAddress and still reads back unchanged. So the IP requirement
        ' enforced for the Tcp/IP device below does not apply to USB.
        Assert.Equal({"Gate B full", "Gate B", "SN-B", "in", "USB", "", "Hall Gate B"}, {Read.DeviceFName, Read.DeviceSName, Read.SerialNumber, Read.DeviceDirection, Read.ConnectionType, Read.IpAddress, Read.DeviceLocation})
    End Sub

    <Fact>
    Public Sub ValidateDevice_ChecksNamesSerialNumberAddressAndCommKeyWithItsMessages()
        TestDatabase.CreateUpgraded()
        Add(NewDevice("Gate A", "SN-A"))
        ' Each lambda breaks exactly one rule of an otherwise valid Gate B. Messages holds the
        ' expected text at the same index. A full name of a single space counts as empty. Lengths
        ' of 251 and 51 are one past the limits. The last three collide with the stored Gate A.
        Dim Breaks As Action(Of Device)() = {Sub(d) d.DeviceFName = " ", Sub(d) d.DeviceFName = New String("x"c, 251),
            Sub(d) d.DeviceSName = "", Sub(d) d.DeviceSName = New String("x"c, 51), Sub(d) d.SerialNumber = "",
            Sub(d) d.IpAddress = "", Sub(d) d.CommKey = "12a", Sub(d) d.DeviceLocation = New String("x"c, 51),
            Sub(d) d.DeviceFName = "Gate A full", Sub(d) d.DeviceSName = "Gate A", Sub(d) d.SerialNumber = "SN-A"}
        Dim Messages As String() = {"Please Enter Device Full Name.", "Please Enter Device Full Name with less than 250 characters.",
            "Please Enter Short Name.", "Please Enter Short Name with less than 50 characters.", "Please Enter Device Serial Number.",
            "Please Enter Device Ip Address.", "Please Enter Comm Key as a numeric value.", "Please Enter Device Location with less than 50 characters.",
            "Device Full Name is Already Exists", "Device Short Name is Already Exists", "Device Serial Number is Already Exists"}
        For i = 0 To Breaks.Length - 1
            ' DeviceId starts at -1 so that the assertion below proves a refused add leaves the id
            ' untouched.
            Dim objDevice = NewDevice("Gate B", "SN-B"), objError As New ErrorObj, DeviceId As Integer = -1
            Breaks(i)(objDevice)
            AddDevice(DeviceId, objDevice, objError)
            Assert.Equal(Messages(i), objError.Message)
            Assert.Equal(-1, DeviceId)
        Next
        ' Only Gate A is stored, which shows that none of the eleven refused devices reached the
        ' table.
        Assert.Equal("1", Column("select count(*) from Devices where DeviceId>2"))
        ' A device may keep its own names and serial number when it is edited.
        Dim Own = NewDevice("Gate A", "SN-A")
        ' With its own stored id, Gate A's names and serial number match only its own row, and
        ' ValidateDevice accepts them.
        Own.DeviceId = CInt(Column("select DeviceId from Devices where SerialNumber='SN-A'"))
        Assert.Equal("", ValidateDevice(Own))
    End Sub

    <Fact>
    Public Sub UpdateDeviceById_RewritesTheDeviceAndTheDirectionOfItsLogsInEveryLogTable()
        TestDatabase.CreateUpgraded()
        Dim A = NewDevice("Gate A", "SN-A"), B = NewDevice("Gate B", "SN-B")
        Add(A) : Add(B)
        ' February rows go into DeviceLogs and March rows into the month table. B's logs carry an
        ' empty Direction, with 'out' and then 'in' in C1.
        TestDatabase.Execute(MonthTable &
            "INSERT INTO DeviceLogs (DeviceId, UserId, LogDate, Direction, C1) VALUES (" & A.DeviceId & ", '1', '2024-02-01 09:00:00', 'in', 'in'), (" & B.DeviceId & ", '1', '2024-02-01 18:00:00', '', 'out');" &
            "INSERT INTO DeviceLogs_3_2024 (DeviceId, UserId, LogDate, Direction, C1) VALUES (" & A.DeviceId & ", '1', '2024-03-01 09:00:00', 'in', 'in'), (" & B.DeviceId & ", '1', '2024-03-01 18:00:00', '', 'in');")
        Dim objError As New ErrorObj
        ' A switches to the fixed direction "out", while B below becomes "inout".
        A.DeviceDirection = "out" : A.DeviceFName = "Gate A renamed" : A.IpAddress = "10.0.0.9"
        UpdateDeviceById(A, objError)
        B.DeviceDirection = "inout" : B.DeviceLocation = "Yard"
        UpdateDeviceById(B, objError)
        Assert.Equal("", objError.Message)
        Assert.Equal("Gate A renamed|out|10.0.0.9", Column("select DeviceFName||'|'||DeviceDirection||'|'||IpAddress from Devices where DeviceId=" & A.DeviceId))
        Assert.Equal("inout|Yard", Column("select DeviceDirection||'|'||DeviceLocation from Devices where DeviceId=" & B.DeviceId))
        ' In LogDate order the result is A Feb out, B Feb out, A Mar out, B Mar in. Every log of A
        ' takes A's new fixed direction in both tables. B's logs take their C1 value, 'out' in
        ' February and 'in' in March.
        Assert.Equal("out,out,out,in", Column("select group_concat(Direction) from (select DeviceId, LogDate, Direction from DeviceLogs union all select DeviceId, LogDate, Direction from DeviceLogs_3_2024 order by LogDate)"))
    End Sub

    <Fact>
    Public Sub UpdateDeviceIpAddressAndCheckStateById_ChangeOnlyThatDevice()
        TestDatabase.CreateUpgraded()
        Dim IdA = Add(NewDevice("Gate A", "SN-A")), IdB = Add(NewDevice("Gate B", "SN-B"))
        Dim objError As New ErrorObj
        ' Each device gets its own address and check state, so any update that touched both rows
        ' would show up in the combined string.
        UpdateDeviceIpAddressById("192.168.1.20", IdA, objError)
        UpdateDeviceIpAddressById("192.168.1.21", IdB, objError)
        UpdateDeviceCheckStateById("True", IdA, objError)
        UpdateDeviceCheckStateById("False", IdB, objError)
        Assert.Equal("", objError.Message)
        ' The check state is stored as the passed text in the Devices column C1.
        Assert.Equal("192.168.1.20 True,192.168.1.21 False", Column("select group_concat(IpAddress||' '||C1) from (select * from Devices where DeviceId>2 order by DeviceId)"))
    End Sub

    <Fact>
    Public Sub DeleteDeviceById_DeletesADeviceWithoutLogsAndRefusesOneWithLogs()
        TestDatabase.CreateUpgraded()
        Dim IdA = Add(NewDevice("Gate A", "SN-A")), IdB = Add(NewDevice("Gate B", "SN-B")), IdC = Add(NewDevice("Gate C", "SN-C"))
        ' B has a log only in the month table and C only in DeviceLogs. Refusing both shows that
        ' DeleteDeviceById looks in every log table.
        TestDatabase.Execute(MonthTable &
            "INSERT INTO DeviceLogs_3_2024 (DeviceId, UserId, LogDate) VALUES (" & IdB & ", '1', '2024-03-01 09:00:00');" &
            "INSERT INTO DeviceLogs (DeviceId, UserId, LogDate) VALUES (" & IdC & ", '1', '2024-02-01 09:00:00');")
        Dim objError As New ErrorObj
        DeleteDeviceById(IdA, objError)
        Assert.Equal("", objError.Message)
        DeleteDeviceById(IdB, objError)
        Assert.Equal("Log records exists for this device.", objError.Message)
        ' A fresh ErrorObj means the next assertion reads a message set by C's delete, not one
        ' left over from B's.
        objError = New ErrorObj
        DeleteDeviceById(IdC, objError)
        Assert.Equal("Log records exists for this device.", objError.Message)
        ' Only A, which had no logs, is gone.
        Assert.Equal(IdB & "," & IdC, Column("select group_concat(DeviceId) from (select DeviceId from Devices where DeviceId>2 order by DeviceId)"))
    End Sub

    <Fact>
    Public Sub DeviceLists_GiveTheRegisteredDevicesWithoutTheManualEntryOnes()
        TestDatabase.CreateUpgraded()
        Dim A = NewDevice("Gate A", "SN-A"), B = NewDevice("Gate B", "SN-B")
        B.ConnectionType = "USB" : B.DeviceLocation = "Annex"
        Dim IdA = Add(A), IdB = Add(B)
        Dim dv As DataView = Nothing, objError As New ErrorObj
        ' Only the two added devices come back. The rows already in the upgraded database are left
        ' out.
        GetDeviceDetails(dv, objError)
        Assert.Equal({"SN-A", "SN-B"}, dv.Cast(Of DataRowView).Select(Function(r) CStr(r("SerialNumber"))).ToArray())
        ' The third argument is a row filter over the same columns. Here it narrows the list to
        ' Gate B.
        GetDeviceDetails(dv, objError, "DeviceSName='Gate B'")
        Assert.Equal(IdB, CInt(dv(0)("DeviceId")))
        Assert.Equal(1, dv.Count)
        ' B is USB, so only A is listed as a TCP/IP device.
        GetTCPIPDeviceDetails(dv, objError)
        Assert.Equal({"SN-A"}, dv.Cast(Of DataRowView).Select(Function(r) CStr(r("SerialNumber"))).ToArray())

        Dim Names As New ArrayList
        GetDeviceNamesList(Names, objError)
        ' Names come back in id order, each pairing the id with the short name.
        Assert.Equal({IdA & " Gate A", IdB & " Gate B"}, Names.Cast(Of RecordList).Select(Function(r) r.Id & " " & r.Name).ToArray())
        Dim Id As Integer
        ' Lookup is by short name. Both devices are queried so a result that always returned one
        ' of them would fail.
        GetDeviceIdByName("Gate B", Id, objError)
        Assert.Equal(IdB, Id)
        GetDeviceIdByName("Gate A", Id, objError)
        Assert.Equal(IdA, Id)
        Dim Locations As New ArrayList
        GetLocationlist(Locations, objError)
        Assert.Equal("", objError.Message)
        ' The list is sorted and includes an empty location, which neither added device has. So it
        ' reads locations from rows besides the two added here.
        Assert.Equal({"", "Annex", "Hall Gate A"}, Locations.Cast(Of String).ToArray())
    End Sub

    <Fact>
    Public Sub GetVerificationModeAndAttendanceStates_ReadTheCodeTables()
        TestDatabase.CreateUpgraded()
        Dim Modes As New Dictionary(Of String, String), States As New Dictionary(Of String, String)
        ' Both dictionaries are keyed by the code as text and are filled from code tables the
        ' upgraded database already holds.
        GetVerificationMode(Modes)
        GetAttendanceStates(States)
        Assert.Equal("VS_FP", Modes("1"))
        Assert.Equal("VS_FACE", Modes("15"))
        Assert.Equal("Check-In", States("0"))
        Assert.Equal("Break-Out", States("2"))
    End Sub

#End Region

#Region "Status and connectivity"

    <Fact>
    Public Sub AddDeviceStatus_AddsARowWhenTheStatusChangesAndOtherwiseRefreshesItsTime()
        TestDatabase.CreateUpgraded()
        Dim IdA = Add(NewDevice("Gate A", "SN-A")), IdB = Add(NewDevice("Gate B", "SN-B"))
        Dim objError As New ErrorObj
        ' A's first status adds a row. Its time is then pushed back to 2000 so that the repeat
        ' below can be seen to refresh it.
        AddDeviceStatus(IdA, "Online", objError)
        TestDatabase.Execute("update DevicesStatus set LastDeviceStatusOn='2000-01-01 00:00:00'")
        ' Same status as A's last row: no new row is added, only LastDeviceStatusOn is renewed.
        ' The count of rows dated before 2001 being 0 proves that.
        AddDeviceStatus(IdA, "Online", objError)
        AddDeviceStatus(IdB, "Online", objError)
        ' B changes from Online to Offline, so each status gets a row. That gives three rows in
        ' all: A Online, B Online, B Offline.
        AddDeviceStatus(IdB, "Offline", objError)
        Assert.Equal("", objError.Message)
        Assert.Equal("Online,Online,Offline", Column("select group_concat(DeviceStatus) from (select * from DevicesStatus order by DeviceStatusId)"))
        Assert.Equal("0", Column("select count(*) from DevicesStatus where LastDeviceStatusOn<'2001'"))

        Dim dv As DataView = Nothing
        ' The filter names Devices.DeviceId because the status logs are joined with Devices. That
        ' join is also why SerialNumber is available in the result.
        GetDeviceStatusLogsWithFilterExpression(dv, "Devices.DeviceId=" & IdB, objError)
        Assert.Equal("", objError.Message)
        Assert.Equal({"Online", "Offline"}, dv.Cast(Of DataRowView).Select(Function(r) CStr(r("DeviceStatus"))).ToArray())
        Assert.Equal("SN-B", dv(0)("SerialNumber"))
    End Sub

    <Fact>
    Public Sub AddDeviceConnectivityStatus_LogsEachConnectionAndTheFilteredListShowsThem()
        TestDatabase.CreateUpgraded()
        Dim IdA = Add(NewDevice("Gate A", "SN-A")), IdB = Add(NewDevice("Gate B", "SN-B"))
        Dim objError As New ErrorObj
        ' Date and device id are passed as text. Each call adds one connectivity row whatever its
        ' status.
        AddDeviceConnectivityStatus("2024-03-01 09:00:00", CStr(IdA), "Connected", "PC1", objError)
        AddDeviceConnectivityStatus("2024-03-01 10:00:00", CStr(IdB), "Disconnected", "PC2", objError)
        Assert.Equal("", objError.Message)
        Assert.Equal("Connected PC1,Disconnected PC2", Column("select group_concat(Status||' '||ConnectedFrom) from DeviceConnectivityLogs"))
        Dim dv As DataView = Nothing
        GetDeviceConnectivityLogStatusWithFilterExpression(dv, "Devices.DeviceId=" & IdB, objError)
        Assert.Equal("", objError.Message)
        Assert.Equal(1, dv.Count)
        Assert.Equal("Disconnected", dv(0)("Status"))
        ' StatusDateTime comes back as a date equal to the text passed in.
        Assert.Equal(#3/1/2024 10:00:00 AM#, CDate(dv(0)("StatusDateTime")))
    End Sub

#End Region

#Region "Device commands, operation and error logs"

    <Fact>
    Public Sub DeviceCommands_AreQueuedReadMarkedAndDeleted()
        TestDatabase.CreateUpgraded()
        Add(NewDevice("Gate A", "SN-A"))
        Dim objError As New ErrorObj
        For Each t In {"Reboot", "Clear logs"}
            Dim objCommand As New DeviceCommand
            ' Command is the upper-cased title, so the assertions can tell a swapped Title and
            ' Command apart.
            objCommand.Title = t : objCommand.Command = t.ToUpper() : objCommand.Type = "Device"
            AddDeviceCommand("SN-A", objCommand, "2024-03-01 09:00:00", "2024-03-01 09:00:00", objError)
        Next
        Assert.Equal("", objError.Message)
        Dim Pending As New ArrayList
        ' Pending commands for the serial number come back in the order they were queued.
        GetDeviceCommandsBySerialNumber("SN-A", Pending, objError)
        Assert.Equal({"Reboot REBOOT", "Clear logs CLEAR LOGS"}, Pending.Cast(Of DeviceCommand).Select(Function(c) c.Title & " " & c.Command).ToArray())

        For Each Queued As DeviceCommand In Pending
            Dim One As New DeviceCommand
            One.DeviceCommandId = Queued.DeviceCommandId
            ' Reading by id returns the same title and command, and the type given when the
            ' command was queued.
            GetDeviceCommandById(One, objError)
            Assert.Equal(Queued.Title & "|" & Queued.Command & "|Device", One.Title & "|" & One.Command & "|" & One.Type)
        Next

        ' Marking the first command Executed stores the execution date. That command then leaves
        ' the pending list, which drops to one below.
        UpdateDeviceCommandStatus(Pending(0).DeviceCommandId, "Executed", "2024-03-02 10:00:00", objError)
        Dim dv As DataView = Nothing
        GetDeviceCommands(dv, "Status='Executed'", objError)
        Assert.Equal("", objError.Message)
        ' GetDeviceCommands joins the device, so each command carries its device's short name.
        Assert.Equal("Reboot Gate A", dv(0)("Title") & " " & dv(0)("DeviceSName"))
        Assert.Equal(#3/2/2024 10:00:00 AM#, CDate(dv(0)("ExecutionDate")))
        Pending.Clear()
        GetDeviceCommandsBySerialNumber("SN-A", Pending, objError)
        Assert.Equal(1, Pending.Count)

        DeleteDeviceCommandById(Pending(0).DeviceCommandId, objError)
        ' The filter "1=1" lists every command. Only the executed Reboot remains after the pending
        ' one is deleted.
        GetDeviceCommands(dv, "1=1", objError)
        Assert.Equal({"Reboot"}, dv.Cast(Of DataRowView).Select(Function(r) CStr(r("Title"))).ToArray())
    End Sub

    <Fact>
    Public Sub AddDeviceOperationLogs_StoresEachOperationOnceAndGetDeviceOperationLogsNamesIt()
        TestDatabase.CreateUpgraded()
        Add(NewDevice("Gate A", "SN-A"))
        Dim objError As New ErrorObj
        ' Operation codes 0 and 4 are logged. The third call repeats code 4 with the same time and
        ' serial number and is stored only once, so two rows remain.
        AddDeviceOperationLogs(0, "2024-03-01 09:00:00", "SN-A", objError)
        AddDeviceOperationLogs(4, "2024-03-01 09:05:00", "SN-A", objError)
        AddDeviceOperationLogs(4, "2024-03-01 09:05:00", "SN-A", objError)
        Assert.Equal("", objError.Message)
        Dim dv As DataView = Nothing
        ' The filter text can carry an ORDER BY clause. Ordering by execution time puts code 4 in
        ' the second row.
        GetDeviceOperationLogs(dv, "SerialNumber='SN-A' order by DeviceOperationLogExecutedOn", objError)
        Assert.Equal("", objError.Message)
        Assert.Equal(2, dv.Count)
        ' The operation name is compared with the name table's own entry for code 4 rather than
        ' with a fixed string.
        Assert.Equal(Column("select OperationLogTypeName from DeviceOperationLogTypes where OperationLogTypeCode=4"), dv(1)("OperationLogTypeName"))
        Assert.Equal("Gate A", dv(0)("DeviceSName"))
    End Sub

    <Fact>
    Public Sub AddDeviceErrorMessage_StoresTheErrorAndGetDeviceErrorMesagesListsIt()
        TestDatabase.CreateUpgraded()
        Add(NewDevice("Gate A", "SN-A"))
        Dim objError As New ErrorObj
        ' The log stream, tab included, is stored verbatim. The second error comes from an unknown
        ' serial number and has an apostrophe in its message; it is still stored.
        AddDeviceErrorMessage("SN-A", "Bad date", "1" & vbTab & "x", "2024-03-01 09:00:00", objError)
        AddDeviceErrorMessage("SN-X", "It's unknown", "", "2024-03-02 09:00:00", objError)
        Assert.Equal("", objError.Message)
        Dim dv As DataView = Nothing
        GetDeviceErrorMesages(dv, "1=1 order by CreatedDate", objError)
        Assert.Equal("", objError.Message)
        ' The unknown serial number matches no device, so its DeviceSName is null.
        ' Convert.ToString reads it as "", leaving a trailing space in the second entry.
        Assert.Equal({"Bad date Gate A", "It's unknown "}, dv.Cast(Of DataRowView).Select(Function(r) r("ErrorMessage") & " " & Convert.ToString(r("DeviceSName"))).ToArray())
        Assert.Equal("1" & vbTab & "x", dv(0)("LogStream"))
    End Sub

    <Fact>
    Public Sub GetDeviceUsersListByDeviceId_ListsEachEmployeeSeenInAnyLogTableOnce()
        TestDatabase.CreateUpgraded()
        Dim IdA = Add(NewDevice("Gate A", "SN-A"))
        ' Employee 11 has logs in both tables, 12 only in the month table, and 13 has a log on
        ' device 99 and no employee row. Only 11 and 12 are listed, each once.
        TestDatabase.Execute("INSERT INTO Employees (EmployeeName, EmployeeCode, EmployeeCodeInDevice, CompanyId, DepartmentId, CategoryId, Status, EmployementType, RecordStatus) VALUES ('Ann', 'E1', '11', 1, 1, 1, 'Working', 'Permanent', 1), ('Bob', 'E2', '12', 1, 1, 1, 'Working', 'Permanent', 1);" &
            MonthTable &
            "INSERT INTO DeviceLogs (DeviceId, UserId, LogDate) VALUES (" & IdA & ", '11', '2024-02-01 09:00:00');" &
            "INSERT INTO DeviceLogs_3_2024 (DeviceId, UserId, LogDate) VALUES (" & IdA & ", '11', '2024-03-01 09:00:00'), (" & IdA & ", '12', '2024-03-01 09:00:00'), (99, '13', '2024-03-01 09:00:00');")
        Dim ds As New DataSet, objError As New ErrorObj
        GetDeviceUsersListByDeviceId(ds, "DeviceId=" & IdA, objError)
        Assert.Equal("", objError.Message)
        ' Both employees belong to company 1, whose short name in the upgraded database is
        ' Default. The names are sorted because the row order is not checked.
        Assert.Equal({"11 Ann Default", "12 Bob Default"}, ds.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r("EmployeeCodeInDevice") & " " & r("EmployeeName") & " " & r("CompanySName")).OrderBy(Function(s) s).ToArray())
    End Sub

#End Region

#Region "Push bookkeeping"

    <Fact>
    Public Sub PushBookkeeping_FindsTheDeviceBySerialNumber()
        TestDatabase.CreateUpgraded()
        Dim IdA = Add(NewDevice("Gate A", "SN-A")), IdB = Add(NewDevice("Gate B", "SN-B"))
        Dim objError As New ErrorObj, Exists As Boolean, DeviceId As Integer
        CheckExistenceOfDevice("SN-B", Exists, objError)
        Assert.True(Exists)
        ' Exists is reset first, so the assertion shows the unknown serial does not report True.
        Exists = False
        CheckExistenceOfDevice("SN-Z", Exists, objError)
        Assert.False(Exists)
        ' Both serial numbers are looked up so that a lookup ignoring its argument would fail.
        GetDeviceIdBySerialNumber("SN-B", DeviceId, objError)
        Assert.Equal(IdB, DeviceId)
        GetDeviceIdBySerialNumber("SN-A", DeviceId, objError)
        Assert.Equal(IdA, DeviceId)
        Assert.Equal("", objError.Message)
    End Sub

    <Fact>
    Public Sub PushBookkeeping_KeepsEachDevicesStampsPingAndLastDownloadDate()
        TestDatabase.CreateUpgraded()
        Dim IdA = Add(NewDevice("Gate A", "SN-A")), IdB = Add(NewDevice("Gate B", "SN-B"))
        Dim objError As New ErrorObj
        UpdateDeviceLastPingBySerialNumber("SN-A", "2024-03-01 09:00:00", objError)
        UpdateDeviceLastPingBySerialNumber("SN-B", "2024-03-02 10:00:00", objError)
        ' Only A's transaction stamp changes, so B keeps its starting 0 as read below.
        UpdateDeviceTransactionStampBySerialNumber("SN-A", "9876", objError)
        UpdateDeviceOpStampBySerialNumber("SN-A", "54", objError)
        UpdateDeviceOpStampBySerialNumber("SN-B", "7", objError)
        Assert.Equal("", objError.Message)
        Assert.Equal("2024-03-01 09:00:00,2024-03-02 10:00:00", Column("select group_concat(LastPing) from (select * from Devices where DeviceId>2 order by DeviceId)"))
        Dim Stamp As String = Nothing, TimeZone As String = Nothing, OpStamp As String = Nothing
        ' The three results are returned through ByRef strings. Both devices have the TimeZone of
        ' 330 they got when added.
        GetDeviceTransactionStampAndOpStampAndTimeZoneBySerialNumber("SN-A", Stamp, TimeZone, OpStamp, objError)
        Assert.Equal("9876 54 330", Stamp & " " & OpStamp & " " & TimeZone)
        GetDeviceTransactionStampAndOpStampAndTimeZoneBySerialNumber("SN-B", Stamp, TimeZone, OpStamp, objError)
        Assert.Equal("0 7 330", Stamp & " " & OpStamp & " " & TimeZone)

        ' A device that has not downloaded yet reads the schema's 1900-01-01.
        Dim LastDate As String = Nothing
        GetLastLogDownloadDate(IdA, LastDate, objError)
        Assert.Equal(#1/1/1900#, CDate(LastDate))
        ' The download dates are written straight into Devices, including a leap-day date for B,
        ' so each device's value can be read back separately.
        TestDatabase.Execute("update Devices set LastLogDownloadDate='2024-03-05 08:30:00' where DeviceId=" & IdA & ";update Devices set LastLogDownloadDate='2024-02-29 17:00:00' where DeviceId=" & IdB)
        GetLastLogDownloadDate(IdA, LastDate, objError)
        Assert.Equal(#3/5/2024 8:30:00 AM#, CDate(LastDate))
        GetLastLogDownloadDate(IdB, LastDate, objError)
        Assert.Equal(#2/29/2024 5:00:00 PM#, CDate(LastDate))
        Assert.Equal("", objError.Message)
    End Sub

#End Region

End Class
