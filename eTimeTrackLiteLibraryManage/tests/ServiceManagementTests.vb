Imports System.IO
Imports eTimeTrackLiteLibrary.Utilities

''' <summary>
''' ServiceManagement's push-storage jobs, each called with a settings file of its own format
''' pointing at a 6.6 database.
''' </summary>
Public Class ServiceManagementTests

    ''' <summary>A 6.6 database with device "SN1" (DeviceId returned) and an MS Access settings file
    ''' for it; with a password, line 4 holds it encrypted under the code's key.</summary>
    Private Shared Function Setup(ByRef DeviceId As Integer, Optional ByVal Password As String = Nothing) As String
        ' Each test gets its own copy of the upgraded database, so stamps and rows written here do
        ' not carry over between tests.
        TestDatabase.CreateUpgraded()
        ' Both stamps start at '0' and the direction at 'inout', so later tests can see an update
        ' or a direction set on the device.
        TestDatabase.Execute("INSERT INTO Devices(DeviceFName,DeviceSName,SerialNumber,DeviceDirection,TransactionStamp,OpStamp) VALUES('Gate','G','SN1','inout','0','0')")
        ' The id is read back by serial because the database assigns it.
        DeviceId = CInt(TestDatabase.Scalar("SELECT DeviceId FROM Devices WHERE SerialNumber='SN1'"))
        ' The lines are the provider name, the database path, a Boolean flag for a password and,
        ' only when a password is given, its encrypted form as a fourth line.
        Return Settings(If(Password Is Nothing, New String() {"MS Access", TestDatabase.CurrentFile(), "False"},
            New String() {"MS Access", TestDatabase.CurrentFile(), "True", Encryption64.Encrypt(Password, "YOUR_ENCRYPTION_KEY")}))
    End Function

    Private Shared Function Settings(ByVal ParamArray Lines As String()) As String
        ' A fresh GUID in "N" form, 32 hex digits without hyphens, makes each settings file name
        ' unique.
        Dim file As String = Path.Combine(Path.GetTempPath(), "etl-service-" & Guid.NewGuid().ToString("N") & ".txt")
        IO.File.WriteAllLines(file, Lines)
        Return file
    End Function

    <Fact>
    Public Sub GetParallelDatabaseDetailsForWeb_ReadsTheExportSettings()
        ' The literal 0 goes to a ByRef parameter, so Visual Basic passes a temporary and the
        ' device id is discarded.
        Dim Source = Setup(0, "secret")
        ' Updates every row. The trailing space in 'sa ' checks that the user name is trimmed when
        ' read.
        TestDatabase.Execute("UPDATE ParallelDatabaseDetails SET TableName='Punches', DatabaseUserName='sa '")
        Dim Details As New ParallelDatabaseDetails, Err As New ErrorObj
        ServiceManagement.GetParallelDatabaseDetailsForWeb(Details, Err, Source)
        Assert.Equal("", Err.Message)
        Assert.Equal("Punches", Details.TableName)
        Assert.Equal("sa", Details.DatabaseUserName)
        ' Neither value is set by this test, so these show what is read back from the upgraded
        ' database as it stands.
        Assert.Equal("out", Details.OutValue)
        Assert.False(Details.IsParallelDatabaseDowload)
        ' A settings file that cannot be read is reported, not thrown.
        ServiceManagement.GetParallelDatabaseDetailsForWeb(Details, Err, Settings("MS Access", TestDatabase.CurrentFile(), "maybe"))
        ' "maybe" cannot be parsed as a Boolean. The reused Err now carries a message naming the
        ' type, instead of an exception escaping.
        Assert.Contains("Boolean", Err.Message)
    End Sub

    <Fact>
    Public Sub CheckExistenceOfDevice_FindsARegisteredSerialOnly()
        Dim Source = Setup(0)
        Dim Found As Boolean, Unknown As Boolean, Err As New ErrorObj
        ' Both lookups share one Err, so the empty message afterwards means neither call reported
        ' a failure.
        ServiceManagement.CheckExistenceOfDevice("SN1", Found, Err, Source)
        ServiceManagement.CheckExistenceOfDevice("NOPE", Unknown, Err, Source)
        Assert.Equal("", Err.Message)
        Assert.True(Found)
        Assert.False(Unknown)
    End Sub

    <Fact>
    Public Sub GetDeviceIdBySerialNumber_GivesTheRegisteredDevicesId()
        Dim Id As Integer, Source = Setup(Id)
        Dim Got As Integer = -1, Err As New ErrorObj
        ' Got starts at -1, so a call that never sets it fails the comparison. Id was filled by
        ' Setup through its ByRef parameter.
        ServiceManagement.GetDeviceIdBySerialNumber("SN1", Got, Err, Source)
        Assert.Equal("", Err.Message)
        Assert.Equal(Id, Got)
    End Sub

    <Fact>
    Public Sub AddDeviceOperationLogs_StoresEachOperationOnce()
        Dim Source = Setup(0)
        Dim Err As New ErrorObj
        ' Sends the same code, time and serial twice. One row afterwards means the second call is
        ' passed over without an error message. SQLite returns COUNT as a 64-bit integer, hence
        ' 1L.
        ServiceManagement.AddDeviceOperationLogs(4, "2024-03-05 08:00:00", "SN1", Err, Source)
        ServiceManagement.AddDeviceOperationLogs(4, "2024-03-05 08:00:00", "SN1", Err, Source)
        Assert.Equal("", Err.Message)
        Assert.Equal(1L, TestDatabase.Scalar("SELECT COUNT(*) FROM DeviceOperationLogs WHERE SerialNumber='SN1' AND DeviceOperationLogCode=4"))
    End Sub

    <Fact>
    Public Sub SaveEmployeeBioForWeb_StoresTheUserAndFingerprints()
        Dim Source = Setup(0)
        Dim EmpId As Integer, Err As New ErrorObj
        ' Finds or creates the employee for device code "7"; its id feeds the save.
        ServiceManagement.getEmployeeIdbyDeviceCodeForWeb(Source, "7", 1, EmpId, Err)
        ' After the id come the name, device password, RFID number, device group, the fingerprint
        ' templates, an empty face template and the template version "10".
        ServiceManagement.SaveEmployeeBioForWeb(Source, EmpId, "Ann", "1234", "998877", 2, New ArrayList From {"TPL0", "TPL1"}, "", "10", Err)
        Assert.Equal("", Err.Message)
        Assert.Equal("Ann|1234|998877|2", TestDatabase.Scalar("SELECT EmployeeName||'|'||EmployeeDevicePassword||'|'||EmployeeRFIDNumber||'|'||EmployeeDeviceGroup FROM Employees WHERE EmployeeId=" & EmpId))
        ' Each template is stored under its list position as BioId: TPL0 as 0 and TPL1 as 1.
        Assert.Equal("0:TPL0,1:TPL1", TestDatabase.Scalar("SELECT group_concat(BioId||':'||Bio) FROM (SELECT * FROM EmployeesBio WHERE EmployeeId=" & EmpId & " AND BioType='Fingerprint' AND BioVersion='10' ORDER BY BioId)"))
    End Sub

    <Fact>
    Public Sub GetEmployeeIdbyDeviceCodeForWeb_CreatesTheEmployeeOnceThenFindsIt()
        Dim Source = Setup(0)
        ' Err starts as Nothing and Err.Message is read afterwards, so the method must assign the
        ' ErrorObj through its parameter.
        Dim First, Second As Integer, Err As ErrorObj = Nothing
        ServiceManagement.getEmployeeIdbyDeviceCodeForWeb(Source, "42", 1, First, Err)
        ServiceManagement.getEmployeeIdbyDeviceCodeForWeb(Source, "42", 1, Second, Err)
        Assert.Equal("", Err.Message)
        Assert.True(First > 0)
        Assert.Equal(First, Second)
        ' The created employee carries "42" as both its code and its device code, and the second
        ' call adds no row.
        Assert.Equal(1L, TestDatabase.Scalar("SELECT COUNT(*) FROM Employees WHERE EmployeeCodeInDevice='42' AND EmployeeCode='42'"))
    End Sub

    <Fact>
    Public Sub AddDeviceErrorMessage_StoresTheMessage()
        Dim Source = Setup(0)
        Dim Err As New ErrorObj
        ' The log stream keeps its tab, and the created date is stored as the given text.
        ServiceManagement.AddDeviceErrorMessage("SN1", "bad line", "1" & vbTab & "x", "2024-03-05 08:00", Err, Source)
        Assert.Equal("", Err.Message)
        Assert.Equal("bad line|1" & vbTab & "x|2024-03-05 08:00", TestDatabase.Scalar("SELECT ErrorMessage||'|'||LogStream||'|'||CreatedDate FROM DeviceErrorMessages WHERE SerialNumber='SN1'"))
    End Sub

    <Fact>
    Public Sub UpdateDeviceOpStampBySerialNumber_StoresTheStamp()
        Dim Source = Setup(0)
        Dim Err As New ErrorObj
        ServiceManagement.UpdateDeviceOpStampBySerialNumber("SN1", "555", Err, Source)
        Assert.Equal("", Err.Message)
        Assert.Equal("555", TestDatabase.Scalar("SELECT OpStamp FROM Devices WHERE SerialNumber='SN1'"))
    End Sub

    <Fact>
    Public Sub AddDeviceLogsForWebMonthwise_StoresAPushedBodyOnce()
        Dim Id As Integer, Source = Setup(Id)
        ' Each line is tab-separated: device user id, time, a 0 or 1 field, a further field, and
        ' an optional work code. In the first line, 0 gives Direction and C1 'in', C4 0, and work
        ' code 0 when none is given. In the second line, 1 gives 'out' and work code 3. The third
        ' line's 15 lands in C5.
        Dim Body As String = "1" & vbTab & "2024-03-05 08:00:00" & vbTab & "0" & vbTab & "1" & vbLf &
                             "1" & vbTab & "2024-03-05 17:30:00" & vbTab & "1" & vbTab & "1" & vbTab & "3" & vbLf &
                             "2" & vbTab & "2024-04-01 09:00:00" & vbTab & "0" & vbTab & "15" & vbLf
        Dim Data As String = Body, Dirty As Boolean, Err As New ErrorObj
        Dim Details As New ParallelDatabaseDetails
        ' Rows go to one table per month and year of the log time: March 2024 to DeviceLogs_3_2024
        ' and April to DeviceLogs_4_2024. Device users 1 and 2 become employees.
        ServiceManagement.AddDeviceLogsForWebMonthwise(Id, Data, Dirty, Err, Details, Source)
        Assert.Equal("", Err.Message)
        Assert.True(Dirty)
        Assert.Equal("1|2024-03-05 08:00:00|in|in|0|0;1|2024-03-05 17:30:00|out|out|1|3", TestDatabase.Scalar("SELECT group_concat(UserId||'|'||LogDate||'|'||Direction||'|'||C1||'|'||C4||'|'||WorkCode, ';') FROM (SELECT * FROM DeviceLogs_3_2024 ORDER BY LogDate)"))
        Assert.Equal("2|2024-04-01 09:00:00|15", TestDatabase.Scalar("SELECT UserId||'|'||LogDate||'|'||C5 FROM DeviceLogs_4_2024"))
        Assert.Equal(2L, TestDatabase.Scalar("SELECT COUNT(*) FROM Employees WHERE EmployeeCodeInDevice IN ('1','2')"))

        ' The same body again: each line is a duplicate, which is passed over without a message.
        Data = Body
        ServiceManagement.AddDeviceLogsForWebMonthwise(Id, Data, Dirty, Err, Details, Source)
        Assert.Equal("", Err.Message)
        ' Dirty is False when nothing new was stored.
        Assert.False(Dirty)
        Assert.Equal(3L, TestDatabase.Scalar("SELECT (SELECT COUNT(*) FROM DeviceLogs_3_2024)+(SELECT COUNT(*) FROM DeviceLogs_4_2024)"))
    End Sub

    <Fact>
    Public Sub AddDeviceLogsForWebMonthwise_TakesTheDevicesDirectionAndStopsAtABadLine()
        Dim Id As Integer, Source = Setup(Id)
        ' With the device set to 'out', Direction follows the device while C1 still follows the
        ' line's field, giving out and in for user 5.
        TestDatabase.Execute("UPDATE Devices SET DeviceDirection='out' WHERE DeviceId=" & Id)
        Dim Data As String = "5" & vbTab & "2024-03-06 08:00:00" & vbTab & "0" & vbLf & "5" & vbTab & "not-a-date" & vbTab & "0" & vbLf &
                             "6" & vbTab & "2024-03-06 09:00:00" & vbTab & "0" & vbLf
        Dim Dirty As Boolean, Err As New ErrorObj
        ' The second line's time cannot be read, and processing stops there. User 6's valid third
        ' line is never stored, while user 5's first line is, so Dirty is True.
        ServiceManagement.AddDeviceLogsForWebMonthwise(Id, Data, Dirty, Err, New ParallelDatabaseDetails, Source)
        Assert.StartsWith("AddDeviceLogsToDB Web: ", Err.Message)
        Assert.True(Dirty)
        Assert.Equal("5|out|in", TestDatabase.Scalar("SELECT group_concat(UserId||'|'||Direction||'|'||C1) FROM DeviceLogs_3_2024"))
    End Sub

    <Fact>
    Public Sub SaveEmployeeBioForWeb_KeepsStoredValuesForEmptyOnesAndWritesOneSensorAndFace()
        Dim Source = Setup(0)
        Dim EmpId As Integer, Err As New ErrorObj
        ServiceManagement.getEmployeeIdbyDeviceCodeForWeb(Source, "7", 1, EmpId, Err)
        TestDatabase.Execute("UPDATE Employees SET EmployeeDevicePassword='1234', EmployeeRFIDNumber='998877', EmployeeDeviceGroup='2' WHERE EmployeeId=" & EmpId)
        ' An empty name, password "0", RFID "[0000000000]" and group 0 all count as empty and keep
        ' the stored values; the name stays "7" from creation. The trailing 6 makes only the first
        ' template, TPL6, be written, as fingerprint 6. The face template is stored as Face with
        ' BioId 0.
        ServiceManagement.SaveEmployeeBioForWeb(Source, EmpId, "", "0", "[0000000000]", 0, New ArrayList From {"TPL6", "TPL7"}, "FACE", "9", Err, 6)
        Assert.Equal("", Err.Message)
        Assert.Equal("7|1234|998877|2", TestDatabase.Scalar("SELECT EmployeeName||'|'||EmployeeDevicePassword||'|'||EmployeeRFIDNumber||'|'||EmployeeDeviceGroup FROM Employees WHERE EmployeeId=" & EmpId))
        Assert.Equal("Face:0:FACE,Fingerprint:6:TPL6", TestDatabase.Scalar("SELECT group_concat(BioType||':'||BioId||':'||Bio) FROM (SELECT * FROM EmployeesBio WHERE EmployeeId=" & EmpId & " AND BioVersion='9' ORDER BY BioType)"))
    End Sub

    <Fact>
    Public Sub UpdateDeviceTransactionStampBySerialNumber_StoresTheStamp()
        Dim Source = Setup(0)
        Dim Err As New ErrorObj
        ServiceManagement.UpdateDeviceTransactionStampBySerialNumber("SN1", "9001", Err, Source)
        Assert.Equal("", Err.Message)
        ' The transaction stamp is stored as the given text, like the operation stamp.
        Assert.Equal("9001", TestDatabase.Scalar("SELECT TransactionStamp FROM Devices WHERE SerialNumber='SN1'"))
    End Sub

End Class
