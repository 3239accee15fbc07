Imports System.IO
Imports System.Net
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the page's host (host/start) once on a new database made from the schema, brought to 6.6
''' by the admin's login and with two devices registered by the library; stops it (host/stop) at the end.
''' </summary>
Public Class PageHost
    Implements IDisposable

    ''' <summary>
    ''' Four levels up from the test binaries is the project root that holds host/. The schema file
    ''' sits one level above it.
    ''' </summary>
    Private Shared ReadOnly ProjectDir As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."))
    ''' <summary>
    ''' A unique database per fixture instance. Dispose deletes it along with its settings and
    ''' journal files.
    ''' </summary>
    Public ReadOnly DatabaseFile As String = Path.Combine(Path.GetTempPath(), "cdata-test-" & Guid.NewGuid().ToString("N") & ".db")

    ''' <summary>
    ''' The steps run in order: build the schema, write the settings file, log in, register devices,
    ''' unload, and only then start the host on the finished file.
    ''' </summary>
    Public Sub New()
        Using conn As New SqliteConnection("Data Source=" & DatabaseFile)
            conn.Open()
            Using cmd As New SqliteCommand(File.ReadAllText(Path.Combine(ProjectDir,
                "../eTimeTrackLiteLibraryManage/src/eTimeTrackLiteLibrary/Database/eTimeTrackLite.sql")), conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        ' The library reads its database type and file from this settings file, which is kept
        ' beside the database.
        DatabaseConnection.SettingsFile = DatabaseFile & ".txt"
        File.WriteAllLines(DatabaseConnection.SettingsFile, New String() {"MS Access", DatabaseFile, "False"})
        Dim objUser As New eTimeTrackLiteLibrary.Data.Admin.User
        Dim objError As New ErrorObj
        objUser.Login = "admin"
        objUser.Password = "admin"
        ' The login result is not checked directly. objError is shared with AddDevice and is
        ' asserted empty once, after all devices are added.
        UserManagement.GetLoginDetails(objUser, objError)
        ' T7HAND serves the handshake test and T7PUSH the upload tests.
        For Each SerialNumber As String In New String() {"T7HAND", "T7PUSH"}
            Dim objDevice As New Device
            ' AddDevice fills DeviceId by reference, and the value is not used.
            Dim DeviceId As Integer
            objDevice.SerialNumber = SerialNumber
            objDevice.DeviceFName = SerialNumber
            objDevice.DeviceSName = SerialNumber
            objDevice.DeviceDirection = "inout"
            objDevice.ConnectionType = "Tcp/IP"
            objDevice.IpAddress = "127.0.0.1"
            objDevice.CommKey = "0"
            objDevice.DeviceType = "Attendance"
            DeviceManagement.AddDevice(DeviceId, objDevice, objError)
        Next
        ' Releases the library's hold on the database before the host process opens the same file.
        DatabaseConnection.UnloadDB(True)
        Assert.Equal("", objError.Message)
        ' host/start receives the database file path as its single argument.
        Run("start", DatabaseFile)
    End Sub

    ''' <summary>
    ''' Runs host/&lt;Script&gt; through /bin/sh with both path and argument quoted. PORT 8093 must
    ''' match the address Send uses. A nonzero exit throws, so a failed start or stop fails the
    ''' fixture.
    ''' </summary>
    Private Shared Sub Run(ByVal Script As String, Optional ByVal Argument As String = "")
        Dim objStart As New Diagnostics.ProcessStartInfo("/bin/sh", """" & Path.Combine(ProjectDir, "host", Script) & """ """ & Argument & """")
        objStart.UseShellExecute = False
        objStart.EnvironmentVariables("PORT") = "8093"
        Using objProcess As Diagnostics.Process = Diagnostics.Process.Start(objStart)
            objProcess.WaitForExit()
            If objProcess.ExitCode <> 0 Then Throw New Exception("host/" & Script & " failed")
        End Using
    End Sub

    ''' <summary>Sends a device's request to the page; returns the status code, a space and the body.</summary>
    Public Function Send(ByVal Query As String, Optional ByVal Data As String = Nothing) As String
        Dim objRequest As HttpWebRequest = WebRequest.Create("http://127.0.0.1:8093/cdata.aspx?" & Query)
        ' With no proxy the request goes straight to the local host. Without automatic redirects,
        ' 302 replies come back as-is for tests to check.
        objRequest.Proxy = Nothing
        objRequest.AllowAutoRedirect = False
        If Data IsNot Nothing Then
            objRequest.Method = "POST"
            ' ASCII keeps tabs and line feeds unchanged. Any non-ASCII character would be sent as
            ' "?".
            Dim Bytes() As Byte = Text.Encoding.ASCII.GetBytes(Data)
            Using objStream As Stream = objRequest.GetRequestStream()
                objStream.Write(Bytes, 0, Bytes.Length)
            End Using
        End If
        Dim objResponse As HttpWebResponse
        Try
            ' For status codes that GetResponse raises as a WebException, the catch takes the
            ' attached response, so those codes are returned as text too.
            objResponse = objRequest.GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            objResponse = ex.Response
        End Try
        Using objResponse
            ' For example, status 200 with body "OK" returns "200 OK".
            Return CInt(objResponse.StatusCode) & " " & New StreamReader(objResponse.GetResponseStream()).ReadToEnd()
        End Using
    End Function

    ''' <summary>Runs a query on the page's database and returns the first value.</summary>
    Public Function Scalar(ByVal sql As String) As Object
        ' Also used for updates, where ExecuteScalar returns Nothing. The database is opened in
        ' WAL journal mode, which is why Dispose also deletes the -wal and -shm files.
        Using conn As New SqliteConnection("Data Source=" & DatabaseFile & ";Journal Mode=WAL")
            conn.Open()
            Using cmd As New SqliteCommand(sql, conn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The host is stopped first so its process no longer uses the files deleted below.
        Run("stop")
        For Each Suffix As String In New String() {"", ".txt", "-wal", "-shm"}
            File.Delete(DatabaseFile & Suffix)
        Next
    End Sub
End Class

''' <summary>The device push page (cdata.aspx) driven through HTTP in its host.</summary>
Public Class PageTests
    Implements IClassFixture(Of PageHost)

    Private ReadOnly Host As PageHost

    Public Sub New(ByVal Host As PageHost)
        Me.Host = Host
    End Sub

    ''' <summary>Device lines, fields separated by "|" here and by tabs when sent, each ending with a line feed.</summary>
    Private Shared Function Lines(ByVal ParamArray Items() As String) As String
        ' Example: Lines("1|a", "2|b") returns "1", tab, "a", line feed, "2", tab, "b", line feed.
        Return String.Join(vbLf, Items).Replace("|", vbTab) & vbLf
    End Function

    <Fact>
    Public Sub Handshake_AnswersTheDeviceOptionsAndPings_UnknownSerialStoresNothing()
        ' Seeds the values that the option reply must echo back for this device.
        Host.Scalar("update Devices set TransactionStamp='55', OpStamp='66', TimeZone='120' where SerialNumber='T7HAND'")
        Dim Answer As String = Host.Send("SN=T7HAND")
        ' Reply lines end with a carriage return. Only the start and the TimeZone line at the end
        ' are checked, so the options between them are not fixed by this test.
        Assert.StartsWith("200 GET OPTION FROM: T7HAND" & vbCr & "Stamp=55" & vbCr & "OpStamp=66" & vbCr & "ErrorDelay=3600" & vbCr, Answer)
        Assert.EndsWith(vbCr & "TimeZone=120" & vbCr, Answer)
        ' A handshake records LastPing, compared here by today's local date.
        Assert.Equal(Now.ToString("yyyy-MM-dd"), Host.Scalar("select date(LastPing) from Devices where SerialNumber='T7HAND'"))

        ' An unknown serial is still answered 200 OK, but its upload creates no month table.
        Assert.Equal("200 OK", Host.Send("SN=NOPE7"))
        Assert.Equal("200 OK", Host.Send("SN=NOPE7&table=ATTLOG&Stamp=9", Lines("1|2023-01-05 08:00:00|0|1|0")))
        Assert.Equal(0L, Host.Scalar("select count(*) from sqlite_master where name='DeviceLogs_1_2023'"))
    End Sub

    <Fact>
    Public Sub AttendanceUpload_StoresEachPunchOnceInTheMonthTable_CreatesEmployees_SetsStamp()
        Dim Punches As String = Lines("701|2024-03-05 08:01:00|0|1|0", "702|2024-03-05 17:30:00|1|1|5")
        ' The month table does not exist before the first upload, so the page must create it.
        Assert.Equal(0L, Host.Scalar("select count(*) from sqlite_master where name='DeviceLogs_3_2024'"))
        Assert.Equal("200 OK", Host.Send("SN=T7PUSH&table=ATTLOG&Stamp=311", Punches))
        ' Resends the same punches under a new stamp. The query below lists exactly two rows, so
        ' nothing is duplicated.
        Assert.Equal("200 OK", Host.Send("SN=T7PUSH&table=ATTLOG&Stamp=312", Punches))
        ' C1 holds "in" or "out", taken from the third field's 0 or 1.
        Assert.Equal("701 2024-03-05 08:01:00 in 0|702 2024-03-05 17:30:00 out 5", Host.Scalar(
            "select group_concat(UserId || ' ' || LogDate || ' ' || C1 || ' ' || WorkCode, '|') from (select * from DeviceLogs_3_2024 order by UserId)"))
        ' Both employee codes were unknown, so each upload path must create them.
        Assert.Equal(2L, Host.Scalar("select count(*) from Employees where EmployeeCode in ('701', '702')"))
        ' TransactionStamp stores the Stamp of the last accepted upload as text.
        Assert.Equal("312", Host.Scalar("select TransactionStamp from Devices where SerialNumber='T7PUSH'"))
    End Sub

    <Fact>
    Public Sub OperationUpload_StoresOperationLogUsersAndFingerprint_SetsOpStamp()
        ' One OPERLOG body mixes an operation log line, two USER lines and an FP line, each made
        ' of key=value fields.
        Assert.Equal("200 OK", Host.Send("SN=T7PUSH&table=OPERLOG&OpStamp=411", Lines(
            "OPLOG 4|0|2024-03-05 09:00:00|0|0|0|0",
            "USER PIN=801|Name=Ann Lee|Pri=0|Passwd=1234|Card=[12345]|Grp=2",
            "USER PIN=802|Name=Bob|Pri=14|Passwd=99|Card=777|Grp=3",
            "FP PIN=801|FID=6|Size=8|Valid=1|TMP=QUJDREVG")))
        Assert.Equal(1L, Host.Scalar("select count(*) from DeviceOperationLogs where SerialNumber='T7PUSH' and DeviceOperationLogCode=4 and DeviceOperationLogExecutedOn='2024-03-05 09:00:00'"))
        ' Card is stored exactly as sent, brackets included. Grp lands in EmployeeDeviceGroup.
        Assert.Equal("Ann Lee,1234,[12345],2|Bob,99,777,3", Host.Scalar("select group_concat(EmployeeName || ',' || EmployeeDevicePassword || ',' || EmployeeRFIDNumber || ',' || EmployeeDeviceGroup, '|') from (select * from Employees where EmployeeCode in ('801', '802') order by EmployeeCode)"))
        ' FID becomes BioId and the TMP text is kept unchanged in Bio.
        Assert.Equal("Fingerprint 9 6 QUJDREVG", Host.Scalar("select BioType || ' ' || BioVersion || ' ' || BioId || ' ' || Bio from EmployeesBio b join Employees e on e.EmployeeId=b.EmployeeId where EmployeeCode='801'"))
        ' OpStamp stores the last operation upload's stamp.
        Assert.Equal("411", Host.Scalar("select OpStamp from Devices where SerialNumber='T7PUSH'"))
    End Sub

    <Fact>
    Public Sub LinesThePageCannotTake_AreLoggedWithPasswordsHidden()
        ' A date the page cannot parse turns the reply into a redirect (302), and the body is
        ' logged instead.
        Assert.StartsWith("302 ", Host.Send("SN=T7PUSH&table=ATTLOG&Stamp=521", Lines("901|not-a-date|0|1|0")))
        ' The stored LogStream is the received line twice, joined by "/" and ending in CRLF.
        Assert.Equal("901" & vbTab & "not-a-date" & vbTab & "0" & vbTab & "1" & vbTab & "0/901" & vbTab & "not-a-date" & vbTab & "0" & vbTab & "1" & vbTab & "0" & vbCrLf,
            Host.Scalar("select LogStream from DeviceErrorMessages where SerialNumber='T7PUSH' and ErrorMessage like 'AddDeviceLogsToDB: %'"))
        ' The stamp is not advanced after a failed upload.
        Assert.NotEqual("521", Host.Scalar("select TransactionStamp from Devices where SerialNumber='T7PUSH'"))

        ' Grp=x is not numeric, which makes AddUser fail and log the line.
        Assert.StartsWith("302 ", Host.Send("SN=T7PUSH&table=OPERLOG&OpStamp=522", Lines("USER PIN=803|Name=Eve|Pri=0|Passwd=topsecret|Card=0|Grp=x")))
        Dim LogStream As String = Host.Scalar("select LogStream from DeviceErrorMessages where SerialNumber='T7PUSH' and ErrorMessage like 'AddUser: %'")
        ' The logged line masks the password value but keeps the tab that follows it.
        Assert.Contains("Passwd=***" & vbTab, LogStream)
        Assert.DoesNotContain("topsecret", LogStream)
    End Sub
End Class
