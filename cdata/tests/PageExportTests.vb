Imports System.IO
Imports System.Data.Odbc
Imports Mono.Data.Sqlite
Imports eTimeTrackLiteLibrary.Utilities

''' <summary>
''' The page's parallel-database export of pushed punches (cdata.UploadLogsToParallelDatabase), through HTTP
''' in its host: "MS SQL Server" is the OLE DB stand-in (its SQLite file is the server's database), "My Sql"
''' the MariaDB that .ci/mariadb starts (database etl_parallel, user etl/etl). The page decrypts the password
''' with its key YOUR_ENCRYPTION_KEY.
''' </summary>
Public Class PageExportTests
    Implements IClassFixture(Of PageHost)

    ''' <summary>
    ''' Both targets run this same DDL. Each column name here is one that SaveSettings maps a punch
    ''' field to.
    ''' </summary>
    Private Const PunchesTable As String = "CREATE TABLE Punches(EmpNo INT, PunchTime DATETIME, PunchDate VARCHAR(10), PunchClock VARCHAR(8), Dir VARCHAR(5), WC INT, Src VARCHAR(10))"
    ''' <summary>
    ''' Two tab-separated punches for employee 7. The first is 08:00 with third field 0 and work
    ''' code 0. The second is 17:30 with third field 1 and work code 3. Each test uploads this body
    ''' twice.
    ''' </summary>
    Private Const Body As String = "7" & vbTab & "2024-04-05 08:00:00" & vbTab & "0" & vbTab & "1" & vbTab & "0" & vbLf &
        "7" & vbTab & "2024-04-05 17:30:00" & vbTab & "1" & vbTab & "1" & vbTab & "3" & vbLf
    Private Const Exported As String = "7|2024-04-05 08:00:00|2024-04-05|08:00|I|0|DEV;7|2024-04-05 17:30:00|2024-04-05|17:30|O|3|DEV"

    Private ReadOnly Host As PageHost

    Public Sub New(ByVal Host As PageHost)
        Me.Host = Host
    End Sub

    ''' <summary>Saves the export settings (on, every column mapped into Punches) in the page's database.</summary>
    Private Shared Sub SaveSettings(ByVal Type As String, ByVal Database As String)
        Dim Err As New ErrorObj
        ' ReservedField1Value carries SQL quotes, so Src receives the text DEV. For "MS SQL
        ' Server" the Database argument is the SQLite file path.
        DeviceManagement.UpdateParallelDatabaseDetails(New ParallelDatabaseDetails With {.IsParallelDatabaseDowload = True, .DatabaseType = Type,
            .ServerName = "127.0.0.1", .Port = "3306", .Service = "", .DatabaseName = Database, .DatabaseUserName = "etl",
            .DatabasePassword = Encryption64.Encrypt("etl", "YOUR_ENCRYPTION_KEY"), .TableName = "Punches", .EmployeeCode = "EmpNo",
            .LogDateTime = "PunchTime", .LogDateTimeFormat = "yyyy-MM-dd HH:mm:ss", .LogDate = "PunchDate", .LogDateFormat = "yyyy-MM-dd",
            .LogTime = "PunchClock", .LogTimeFormat = "HH:mm", .Direction = "Dir", .InValue = "I", .OutValue = "O", .WorkCode = "WC",
            .IsReservedField1 = True, .ReservedField1 = "Src", .ReservedField1Value = "'DEV'", .IsReservedField2 = False,
            .ReservedField2 = "", .ReservedField2Value = ""}, Err)
        ' Runs before the assert, so the library's database is unloaded even when saving failed.
        DatabaseConnection.UnloadDB(True)
        Assert.Equal("", Err.Message)
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row. Opening a path that does not exist yet creates
    ''' the file, which is how the first call makes the target database.
    ''' </summary>
    Private Shared Function MsSqlServerRun(ByVal Target As String, ByVal Sql As String) As Object
        Using Conn As New SqliteConnection("Data Source=" & Target)
            Conn.Open()
            Using Cmd As New SqliteCommand(Sql, Conn)
                Return Cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Uses the same server, database and user that SaveSettings stores for the page.
    ''' </summary>
    Private Shared Function MySqlRun(ByVal Sql As String) As Object
        Using Conn As New OdbcConnection("DRIVER={MySQL ODBC 5.1 Driver};SERVER=127.0.0.1;Port=3306;DATABASE=etl_parallel;UID=etl;PASSWORD=etl;")
            Conn.Open()
            Using Cmd As New OdbcCommand(Sql, Conn)
                Return Cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    <Fact>
    Public Sub AttendanceUpload_ExportsEachPunchOnceToTheMsSqlServerAndMySqlDatabases()
        ' A fresh file per run, so no rows from an earlier run can satisfy the check.
        Dim Target As String = Path.Combine(Path.GetTempPath(), "cdata-parallel-" & Guid.NewGuid().ToString("N") & ".db")
        Try
            MsSqlServerRun(Target, PunchesTable)
            SaveSettings("MS SQL Server", Target)
            ' The stamps differ but the body is the same, so the second upload resends both
            ' punches.
            Assert.Equal("200 OK", Host.Send("SN=T7PUSH&table=ATTLOG&Stamp=611", Body))
            Assert.Equal("200 OK", Host.Send("SN=T7PUSH&table=ATTLOG&Stamp=612", Body))
            ' The inner ORDER BY fixes the row order that group_concat joins.
            Assert.Equal(Exported, MsSqlServerRun(Target,
                "select group_concat(r, ';') from (select EmpNo||'|'||PunchTime||'|'||PunchDate||'|'||PunchClock||'|'||Dir||'|'||WC||'|'||Src r from Punches order by PunchTime)"))
        Finally
            ' Runs even when an assert failed, and also removes SQLite's WAL and shared-memory
            ' files.
            For Each Suffix As String In New String() {"", "-wal", "-shm"}
                File.Delete(Target & Suffix)
            Next
        End Try

        ' The MariaDB database outlives the test, so dropping first clears rows from earlier runs.
        MySqlRun("DROP TABLE IF EXISTS Punches")
        MySqlRun(PunchesTable)
        SaveSettings("My Sql", "etl_parallel")
        Assert.Equal("200 OK", Host.Send("SN=T7PUSH&table=ATTLOG&Stamp=613", Body))
        Assert.Equal("200 OK", Host.Send("SN=T7PUSH&table=ATTLOG&Stamp=614", Body))
        ' concat_ws and group_concat build the same string shape as the SQLite query, so one
        ' Exported value checks both targets.
        Assert.Equal(Exported, MySqlRun("select group_concat(concat_ws('|',EmpNo,PunchTime,PunchDate,PunchClock,Dir,WC,Src) order by PunchTime separator ';') from Punches"))
    End Sub

    <Fact>
    Public Sub AttendanceUpload_LogsANonNumericEmployeeCodeInsteadOfExportingIt()
        ' Test order is not fixed, so the export is pointed at MariaDB here rather than relying on
        ' what the other test left.
        SaveSettings("My Sql", "etl_parallel")
        ' "A7" is not numeric. The April 2024 punch belongs in DeviceLogs_4_2024.
        Assert.Equal("200 OK", Host.Send("SN=T7PUSH&table=ATTLOG&Stamp=621", "A7" & vbTab & "2024-04-06 08:00:00" & vbTab & "0" & vbTab & "1" & vbLf))
        ' The page still answers 200 OK and records the export failure against the device's serial
        ' number.
        Assert.Equal(1L, Host.Scalar("select count(*) from DeviceErrorMessages where SerialNumber='T7PUSH' and ErrorMessage='Parallel Database export Error:- Employee code is not numeric'"))
        ' The punch is still stored once in the month table even though its export was refused.
        Assert.Equal(1L, Host.Scalar("select count(*) from DeviceLogs_4_2024 where UserId='A7'"))
    End Sub
End Class
