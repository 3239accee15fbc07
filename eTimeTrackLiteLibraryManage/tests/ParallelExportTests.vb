Imports System.IO
Imports System.Data.Odbc
Imports Mono.Data.Sqlite
Imports eTimeTrackLiteLibrary.Utilities

''' <summary>
''' The parallel-database export of punches and its settings. "My Sql" is the MariaDB server that
''' .ci/mariadb starts on 127.0.0.1 (database etl_parallel, user etl, password etl), reached through
''' ODBC; "MS SQL Server" is the OLE DB stand-in, whose SQLite file is that server's database.
''' </summary>
Public Class ParallelExportTests
    ''' <summary>
    ''' MariaDbRun uses this connection string to prepare and read the Punches table directly,
    ''' without going through the library.
    ''' </summary>
    Private Const MariaDb As String = "DRIVER={MySQL ODBC 5.1 Driver};SERVER=127.0.0.1;Port=3306;DATABASE=etl_parallel;UID=etl;PASSWORD=etl;"

    ''' <summary>Export on, every column mapped into table Punches, reserved field Src = 'DEV'.</summary>
    Private Shared Function Settings(ByVal Type As String, ByVal Database As String, ByVal Password As String) As ParallelDatabaseDetails
        ' The quotes are part of ReservedField1Value, and the exported rows show Src as DEV. Every
        ' test that calls this turns the export on.
        Return New ParallelDatabaseDetails With {.IsParallelDatabaseDowload = True, .DatabaseType = Type, .ServerName = "127.0.0.1",
            .Port = "3306", .Service = "", .DatabaseName = Database, .DatabaseUserName = "etl", .DatabasePassword = Password,
            .TableName = "Punches", .EmployeeCode = "EmpNo", .LogDateTime = "PunchTime", .LogDateTimeFormat = "yyyy-MM-dd HH:mm:ss",
            .LogDate = "PunchDate", .LogDateFormat = "yyyy-MM-dd", .LogTime = "PunchClock", .LogTimeFormat = "HH:mm",
            .Direction = "Dir", .InValue = "I", .OutValue = "O", .WorkCode = "WC", .IsReservedField1 = True, .ReservedField1 = "Src",
            .ReservedField1Value = "'DEV'", .IsReservedField2 = False, .ReservedField2 = "", .ReservedField2Value = ""}
    End Function

    ''' <summary>A 6.6 database with device 3 (SN3) and the given export settings saved.</summary>
    Private Shared Sub Setup(ByVal Details As ParallelDatabaseDetails)
        TestDatabase.CreateUpgraded()
        ' The explicit DeviceId 3 matches the device id that both export tests pass to
        ' AddDeviceLogsForWebMonthwise.
        TestDatabase.Execute("insert into Devices(DeviceId,DeviceFName,DeviceSName,SerialNumber,DeviceDirection,DownLoadType,TransactionStamp,OpStamp) values(3,'Gate','G','SN3','inout',1,'0','0')")
        Dim Err As New ErrorObj
        ' The save is checked here, so a failed save shows up at this point rather than as an
        ' empty export later.
        DeviceManagement.UpdateParallelDatabaseDetails(Details, Err)
        Assert.Equal("", Err.Message)
    End Sub

    ''' <summary>Two punches of 7 (in without a work code, out with work code 3) and one of "A7",
    ''' which the library's export passes over: the code goes into SQL unquoted, so it must be digits.</summary>
    Private Const Body As String = "7" & vbTab & "2024-03-05 08:00:00" & vbTab & "0" & vbTab & "1" & vbLf &
        "7" & vbTab & "2024-03-05 17:30:00" & vbTab & "1" & vbTab & "1" & vbTab & "3" & vbLf &
        "A7" & vbTab & "2024-03-05 09:00:00" & vbTab & "0" & vbTab & "1" & vbLf
    Private Const Exported As String = "7|2024-03-05 08:00:00|2024-03-05|08:00|I|0|DEV;7|2024-03-05 17:30:00|2024-03-05|17:30|O|3|DEV"
    ''' <summary>
    ''' The same schema is created in the SQLite file and on the MariaDB server, so both tests
    ''' compare against one Exported string.
    ''' </summary>
    Private Const PunchesTable As String = "CREATE TABLE Punches(EmpNo INT, PunchTime DATETIME, PunchDate VARCHAR(10), PunchClock VARCHAR(8), Dir VARCHAR(5), WC INT, Src VARCHAR(10))"
    ''' <summary>
    ''' SQLite's || operator builds each row into the same pipe-separated form used by Exported.
    ''' </summary>
    Private Const PunchesRows As String = "(EmpNo||'|'||PunchTime||'|'||PunchDate||'|'||PunchClock||'|'||Dir||'|'||WC||'|'||Src)"

    ''' <summary>
    ''' Each call opens its own connection and returns the first column of the first row.
    ''' </summary>
    Private Shared Function MariaDbRun(ByVal Sql As String) As Object
        Using Conn As New OdbcConnection(MariaDb)
            Conn.Open()
            Using Cmd As New OdbcCommand(Sql, Conn)
                Return Cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    <Fact>
    Public Sub AddDeviceLogsForWebMonthwise_ExportsEachPunchOnceToTheMsSqlServerDatabase()
        ' The GUID gives every run its own database file, so rows from earlier runs cannot be
        ' counted.
        Dim Target As String = Path.Combine(Path.GetTempPath(), "etl-parallel-" & Guid.NewGuid().ToString("N") & ".db")
        Using Conn As New SqliteConnection("Data Source=" & Target)
            Conn.Open()
            Using Cmd As New SqliteCommand(PunchesTable, Conn)
                Cmd.ExecuteNonQuery()
            End Using
        End Using
        ' DeviceManagement decrypts the password with its own key, ENCRYPTION_KEY_PLACEHOLDER.
        Setup(Settings("MS SQL Server", Target, Encryption64.Encrypt("pw", "ENCRYPTION_KEY_PLACEHOLDER")))
        Dim Details As New ParallelDatabaseDetails, Err As New ErrorObj
        ' The export reads its settings back from the saved row, not from the object built by
        ' Settings.
        DeviceManagement.GetParallelDatabaseDetailsForWeb(Details, Err)
        ' Both rounds send the same body. Exported holds only two rows, so the second round must
        ' export nothing.
        For Each Round In {1, 2}
            ' Data and Dirty are declared fresh each round, so both rounds start from the same
            ' text.
            Dim Data As String = Body, Dirty As Boolean
            DeviceManagement.AddDeviceLogsForWebMonthwise(3, Data, Dirty, Err, Details)
            Assert.Equal("", Err.Message)
        Next
        Using Conn As New SqliteConnection("Data Source=" & Target)
            Conn.Open()
            Using Cmd As New SqliteCommand("select group_concat(r, ';') from (select " & PunchesRows & " r from Punches order by PunchTime)", Conn)
                Assert.Equal(Exported, Cmd.ExecuteScalar())
            End Using
        End Using
        ' The local March table keeps all three punches, A7 included; only the export leaves A7
        ' out. The count is compared as Long because SQLite's count(*) comes back as a 64-bit
        ' integer.
        Assert.Equal(3L, TestDatabase.Scalar("select count(*) from DeviceLogs_3_2024"))
    End Sub

    <Fact>
    Public Sub ServiceAddDeviceLogsForWebMonthwise_ExportsEachPunchOnceToTheMySqlDatabase()
        ' Dropping and recreating Punches clears rows left by earlier runs on the shared server.
        MariaDbRun("DROP TABLE IF EXISTS Punches")
        MariaDbRun(PunchesTable)
        ' ServiceManagement decrypts the password with its own key, YOUR_ENCRYPTION_KEY.
        Setup(Settings("My Sql", "etl_parallel", Encryption64.Encrypt("etl", "YOUR_ENCRYPTION_KEY")))
        Dim Source As String = Path.Combine(Path.GetTempPath(), "etl-service-" & Guid.NewGuid().ToString("N") & ".txt")
        ' The three lines written here (database type, local database path, flag) tell
        ' ServiceManagement where to find the local punches.
        IO.File.WriteAllLines(Source, {"MS Access", TestDatabase.CurrentFile(), "False"})
        Dim Details As New ParallelDatabaseDetails, Err As New ErrorObj
        ServiceManagement.GetParallelDatabaseDetailsForWeb(Details, Err, Source)
        For Each Round In {1, 2}
            Dim Data As String = Body, Dirty As Boolean
            ServiceManagement.AddDeviceLogsForWebMonthwise(3, Data, Dirty, Err, Details, Source)
            Assert.Equal("", Err.Message)
        Next
        ' MariaDB's concat_ws and group_concat build the same string as the SQLite query in the
        ' other test.
        Assert.Equal(Exported, MariaDbRun("select group_concat(concat_ws('|',EmpNo,PunchTime,PunchDate,PunchClock,Dir,WC,Src) order by PunchTime separator ';') from Punches"))
        Assert.Equal(3L, TestDatabase.Scalar("select count(*) from DeviceLogs_3_2024"))
    End Sub

    <Fact>
    Public Sub UpdateParallelDatabaseDetails_SavesOneRowThatBothReadersGiveBack()
        TestDatabase.CreateUpgraded()
        ' Emptying the table means the first save must insert and the second must update; the
        ' count of 1 checks both.
        TestDatabase.Execute("delete from ParallelDatabaseDetails")
        Dim Saved = Settings("My Sql", "etl_parallel", "secret"), Err As New ErrorObj
        DeviceManagement.UpdateParallelDatabaseDetails(Saved, Err)
        ' Only TableName changes, so seeing Punches2 in the single row shows that the second save
        ' overwrote the first.
        Saved.TableName = "Punches2"
        DeviceManagement.UpdateParallelDatabaseDetails(Saved, Err)
        Assert.Equal("", Err.Message)
        Assert.Equal(1L, TestDatabase.Scalar("select count(*) from ParallelDatabaseDetails"))
        Dim Read As New ParallelDatabaseDetails, ReadForWeb As New ParallelDatabaseDetails
        DeviceManagement.GetParallelDatabaseDetails(Read, Err)
        DeviceManagement.GetParallelDatabaseDetailsForWeb(ReadForWeb, Err)
        Assert.Equal("", Err.Message)
        For Each Got In {Read, ReadForWeb}
            ' Both readers are expected to return identical values, including the password
            ' "secret" exactly as it was saved.
            Assert.Equal("True|My Sql|127.0.0.1|3306|etl_parallel|etl|secret|Punches2|EmpNo|PunchTime|yyyy-MM-dd HH:mm:ss|PunchDate|yyyy-MM-dd|PunchClock|HH:mm|Dir|I|O|WC|True|Src|'DEV'|False",
                String.Join("|", {Got.IsParallelDatabaseDowload, Got.DatabaseType, Got.ServerName, Got.Port, Got.DatabaseName, Got.DatabaseUserName,
                    Got.DatabasePassword, Got.TableName, Got.EmployeeCode, Got.LogDateTime, Got.LogDateTimeFormat, Got.LogDate, Got.LogDateFormat,
                    Got.LogTime, Got.LogTimeFormat, Got.Direction, Got.InValue, Got.OutValue, Got.WorkCode, Got.IsReservedField1, Got.ReservedField1,
                    Got.ReservedField1Value, Got.IsReservedField2}))
        Next
    End Sub

    <Fact>
    Public Sub UpdateParallelDatabaseDetails_RefusesAnIncompleteSettingOnlyWhileTheExportIsOn()
        TestDatabase.CreateUpgraded()
        Dim Bad = Settings("MS SQL Server", "TimeTrack", ""), Err As New ErrorObj
        ' With the export on, a blank server name is refused and the row keeps its upgrade
        ' defaults, localhost and AttendanceLogs.
        Bad.ServerName = ""
        DeviceManagement.UpdateParallelDatabaseDetails(Bad, Err)
        Assert.Equal("Please Enter Server Name.", Err.Message)
        Assert.Equal("localhost|AttendanceLogs", TestDatabase.Scalar("select ServerName||'|'||TableName from ParallelDatabaseDetails"))
        ' With the export off, the same incomplete settings are saved, blank server name and all.
        Bad.IsParallelDatabaseDowload = False
        Err = New ErrorObj
        DeviceManagement.UpdateParallelDatabaseDetails(Bad, Err)
        Assert.Equal("", Err.Message)
        Assert.Equal("|Punches", TestDatabase.Scalar("select ServerName||'|'||TableName from ParallelDatabaseDetails"))
    End Sub

    <Fact>
    Public Sub UpdateIsParrelDatabaseDownloadEnabled_SwitchesTheExportOnAndOff()
        TestDatabase.CreateUpgraded()
        Dim Details As New ParallelDatabaseDetails, Err As New ErrorObj
        DeviceManagement.GetParallelDatabaseDetails(Details, Err)
        ' The apostrophe checks that the password survives each toggle unaltered.
        Details.DatabasePassword = "it's"
        For Each Wanted In {True, False}
            Details.IsParallelDatabaseDowload = Wanted
            DeviceManagement.UpdateIsParrelDatabaseDownloadEnabled(Details, Err)
            Dim Got As New ParallelDatabaseDetails
            DeviceManagement.GetParallelDatabaseDetails(Got, Err)
            Assert.Equal("", Err.Message)
            Assert.Equal(Wanted, Got.IsParallelDatabaseDowload)
            ' TableName and LogTimeFormat are expected to stay at the upgrade defaults while only
            ' the flag changes.
            Assert.Equal("AttendanceLogs|yyyy-MM-dd HH:mm:ss|it's", Got.TableName & "|" & Got.LogTimeFormat & "|" & Got.DatabasePassword)
        Next
    End Sub

    <Fact>
    Public Sub UpdateParallelAttendanceLogsDatabaseDetails_SavesWhatTheReaderGivesBack()
        TestDatabase.CreateUpgraded()
        Dim Saved As New ParallelAttLogExportDetails With {.IsParallelDatabaseDowload = 1, .DatabaseType = "My Sql", .ServerName = "127.0.0.1",
            .DatabaseName = "etl_parallel", .TableName = "AttRecords", .AttendanceDate = "AttDate", .AttendanceDateFormat = "yyyy-MM-dd",
            .EmployeeCode = "EmpNo", .InTime = "InAt", .InTimeFormat = "HH:mm", .outDevice = "OutGate", .Status = "St", .IsReservedField3 = 1,
            .ReservedField3 = "Src", .ReservedField3Value = "'DEV'"}
        Dim Err As New ErrorObj, Got As New ParallelAttLogExportDetails
        DeviceManagement.UpdateParallelAttendanceLogsDatabaseDetails(Saved, Err)
        DeviceManagement.GetAttendanceLogsParallelDatabaseDetails(Got, Err)
        Assert.Equal("", Err.Message)
        ' Fields never set, such as IsReservedField1, ShiftName and Port, are expected to come
        ' back as 0 or an empty string.
        Assert.Equal("1|My Sql|127.0.0.1|etl_parallel|AttRecords|AttDate|yyyy-MM-dd|EmpNo|InAt|HH:mm|OutGate|St|0|1|Src|'DEV'||",
            String.Join("|", {Got.IsParallelDatabaseDowload, Got.DatabaseType, Got.ServerName, Got.DatabaseName, Got.TableName, Got.AttendanceDate,
                Got.AttendanceDateFormat, Got.EmployeeCode, Got.InTime, Got.InTimeFormat, Got.outDevice, Got.Status, Got.IsReservedField1,
                Got.IsReservedField3, Got.ReservedField3, Got.ReservedField3Value, Got.ShiftName, Got.Port}))
    End Sub

End Class
