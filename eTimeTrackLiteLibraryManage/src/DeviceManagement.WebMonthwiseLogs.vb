' Stores tab-separated punch records sent from the web side into per-month log tables, creating
' each month's table on demand, and can copy each record into a separately configured external
' database. AddDeviceLogsForWebMonthwise opens one connection and walks the text line by line. For
' each line it resolves the stored direction from the device's configured mode, inserts the log
' with its raw fields, and adds a placeholder employee for any unknown device code. Key-violation
' failures are reported through the ByRef error object with an empty message and the loop
' continues, while any other failure closes the connection and stops. When parallel copying is
' enabled, UploadLogsToParallelDatabase builds an insert and an existence query from the
' configured column mapping, with IsDigitsOnly guarding values that go into that SQL unquoted.
Imports System.Text
Imports eTimeTrackLiteLibrary.Data.Common
Imports eTimeTrackLiteLibrary.Data.Master
Imports eTimeTrackLiteLibrary.Utilities
Imports System.Web

Partial Public Class DeviceManagement
    Inherits DatabaseConnection

#Region "Variables"

#End Region

#Region "Methods"

#Region "Web" 'These Functions are used from Web of eTimeTrack

    ''' <summary>
    ''' On return isDirty is True once any line was inserted. strData holds either the input with LF
    ''' turned into CRLF, or the last line whose insert or employee step failed. objErrorObj is
    ''' replaced per processed line, so it is left untouched only when no line has two or more
    ''' fields.
    ''' </summary>
    Public Shared Sub AddDeviceLogsForWebMonthwise(ByVal DeviceId As Integer, ByRef strData As String, ByRef isDirty As Boolean, ByRef objErrorObj As ErrorObj, ByVal oParallelDatabaseDetails As ParallelDatabaseDetails)

        Dim Conn As OleDb.OleDbConnection
        ' TableName and direction live outside the loop and carry over between lines: TableName is
        ' recomputed only when the month changes, and direction keeps the previous line's value
        ' when the device lookup matches no case (Nothing on the first line).
        Dim Query, TableName, direction As String

        isDirty = False
        ' Turning LF into CRLF before splitting on CR lets LF-only and CRLF input both split.
        ' Every piece after the first starts with a leftover LF, and CRLF input yields extra empty
        ' pieces such as "a", "", "\nb".
        strData = strData.Replace(vbLf, vbCrLf)
        Dim strLines As String() = strData.Split(vbCr)

        Dim deviceLog As DeviceLogs, Mnth As Integer = 0, Yr As Integer = 0
        Dim VerifyMode As String = "", Swipe As String = ""
        Dim cmd As OleDb.OleDbCommand, rdr As OleDb.OleDbDataReader, PunchDirectionId As String = ""
        Dim line As Integer
        Try
            setupDB1(Conn)
            Conn.Open()
            ' The upper bound Length - 2 leaves out the final piece, which after a trailing line
            ' break is only the leftover LF.
            For line = 0 To strLines.Length - 2
                Dim strDataOfaColumn As String() = strLines(line).Split(vbTab)

                ' Empty pieces and LF-only pieces have fewer than two fields and are skipped.
                ' A line with exactly two fields has no punch direction and is stored as out.
                If strDataOfaColumn.Length > 1 Then

                    deviceLog = New DeviceLogs()
                    ' A fresh ErrorObj per line keeps a duplicate reported on an earlier line from
                    ' surviving a later successful line.
                    objErrorObj = New ErrorObj()
                    deviceLog.DeviceId = DeviceId
                    ' This default is always overwritten by the in/out choice below.
                    deviceLog.DeviceDirection = "altinout"

                    deviceLog.DeviceEmpCode = Trim(strDataOfaColumn(0))
                    ' VB Trim removes only spaces, so the LF left at the start of the piece by the
                    ' split is stripped here.
                    deviceLog.DeviceEmpCode = deviceLog.DeviceEmpCode.Replace(vbLf, "")

                    ' CDate parses with the current culture. An unparseable date throws outside
                    ' the inner Try, so the outer handler ends the whole batch and leaves earlier
                    ' lines stored. The fixed yyyy-MM-dd HH:mm:ss text is both the SQL literal and
                    ' what later CDate calls reparse.
                    deviceLog.LogDateInString = CDate(strDataOfaColumn(1)).ToString("yyyy-MM-dd HH:mm:ss")


                    PunchDirectionId = If(strDataOfaColumn.Length > 2, strDataOfaColumn(2), "")
                    deviceLog.PunchDirectionId = PunchDirectionId

                    ' Only the exact text "0" means in; "1", an empty field or a missing third
                    ' field all give out.
                    If PunchDirectionId = "0" Then
                        deviceLog.DeviceDirection = "in"
                    Else
                        deviceLog.DeviceDirection = "out"
                    End If
                    Swipe = ""
                    VerifyMode = ""
                    ' Fields 2 to 4 are optional: an index past the end is caught and the default
                    ' is used. Swipe repeats the raw direction field for column C4, and a missing
                    ' work code becomes "0".
                    Try
                        Swipe = strDataOfaColumn(2)
                    Catch ex As Exception
                        Swipe = ""
                    End Try
                    Try
                        VerifyMode = strDataOfaColumn(3)
                    Catch ex As Exception
                        VerifyMode = ""
                    End Try
                    Try
                        deviceLog.WorkCode = Trim(strDataOfaColumn(4))
                    Catch ex As Exception
                        deviceLog.WorkCode = "0"
                    End Try

                    deviceLog.DeviceId = DeviceId
                    deviceLog.DownloadDate = Now.ToString("yyyy-MM-dd HH:mm:ss")

                    ' The device's own mode decides the Direction column. A fixed "in" or "out"
                    ' device forces that value, "altinout" stores a blank, and "inout" stores the
                    ' line's own in/out.
                    cmd = New OleDb.OleDbCommand("Select DeviceDirection from Devices where DeviceId=" & deviceLog.DeviceId)
                    cmd.CommandType = CommandType.Text
                    cmd.Connection = Conn
                    cmd.CommandText = RefineQueryForWeb(cmd.CommandText, Conn)
                    rdr = cmd.ExecuteReader()
                    If rdr.Read() Then
                        Select Case rdr("DeviceDirection")
                            Case "in"
                                direction = "in"
                            Case "out"
                                direction = "out"
                            Case "altinout"
                                direction = ""
                            Case "inout"
                                direction = deviceLog.DeviceDirection
                        End Select
                    End If
                    cmd.Dispose()
                    rdr.Close()

                    ' The month and year are compared with the previous line's, so the first line
                    ' always enters, because both start at 0. A line in month 3 of 2024 gives
                    ' DeviceLogs_3_2024, with no zero padding. Creation is tried again whenever
                    ' consecutive lines differ in month, even for a month seen earlier.
                    If Mnth <> CDate(deviceLog.LogDateInString).Month Or Yr <> CDate(deviceLog.LogDateInString).Year Then
                        Dim LogMonth As Integer = Convert.ToDateTime(deviceLog.LogDateInString).Month
                        Dim LogYear As Integer = Convert.ToDateTime(deviceLog.LogDateInString).Year
                        TableName = CStr(LogMonth) & "_" & CStr(LogYear)
                        TableName = "DeviceLogs_" & TableName
                        ' Any creation error, such as the table already existing, is swallowed
                        ' here so the insert goes ahead against the existing table. Any other
                        ' DBTypeCode creates nothing.
                        Try
                            Dim cmdCreateTable As OleDb.OleDbCommand = New OleDb.OleDbCommand
                            Select Case DBTypeCode
                                Case "123"

                                    ' The primary key on (UserId, LogDate) turns a repeated punch
                                    ' for the same code and second into the key violation handled
                                    ' further down.
                                    Query = "CREATE TABLE " & TableName & " (DeviceLogId NUMBER(10,0) NOT NULL ENABLE, DownloadDate  DATE, DeviceId NUMBER(10,0), UserId VARCHAR2(50) NOT NULL ENABLE," &
                                    "LogDate DATE NOT NULL ENABLE,Direction   VARCHAR2(100),AttDirection   VARCHAR2(255),C1   VARCHAR2(255),C2   VARCHAR2(255)," &
                                    "C3   VARCHAR2(255),C4   VARCHAR2(255),C5   VARCHAR2(255),C6   VARCHAR2(255),C7   VARCHAR2(255),WorkCode VARCHAR2(100),Constraint " & TableName & "_PK " &
                                    "Primary Key (UserId, LogDate))"



                                    cmdCreateTable.CommandText = Query
                                    cmdCreateTable.CommandType = CommandType.Text
                                    cmdCreateTable.Connection = Conn
                                    cmdCreateTable.ExecuteNonQuery()

                                    ' These columns have no auto-numbering, so the trigger fills
                                    ' DeviceLogId with MAX + 1 whenever an insert leaves it null,
                                    ' which the insert below always does.
                                    Query = "CREATE OR REPLACE TRIGGER TGR_" & TableName.ToUpper() & " BEFORE insert on " & TableName.ToUpper() & " for each row " &
                                              " WHEN (new.DeviceLogId IS NULL) begin SELECT (SELECT NVL(MAX(DeviceLogId),0)+1  FROM " & TableName.ToUpper() & ") INTO   :new.DeviceLogId FROM   dual; end;"

                                    cmdCreateTable.CommandText = Query
                                    cmdCreateTable.CommandType = CommandType.Text
                                    cmdCreateTable.Connection = Conn
                                    cmdCreateTable.ExecuteNonQuery()

                                    Query = "ALTER TRIGGER  TGR_" & TableName.ToUpper() & " ENABLE"

                                    cmdCreateTable.CommandText = Query
                                    cmdCreateTable.CommandType = CommandType.Text
                                    cmdCreateTable.Connection = Conn
                                    cmdCreateTable.ExecuteNonQuery()

                                Case "789"
                                    ' IDENTITY(1,1) numbers the rows. IGNORE_DUP_KEY = OFF makes a
                                    ' duplicate (UserId, LogDate) raise an error instead of being
                                    ' silently dropped.
                                    Query = "CREATE TABLE " & TableName & " (DeviceLogId int IDENTITY(1,1) NOT NULL, DownloadDate  datetime NULL, DeviceId int NULL, UserId nvarchar(50) NOT NULL," &
                                    "LogDate datetime NOT NULL,Direction   nvarchar(100),AttDirection   nvarchar(255),C1   nvarchar(255),C2   nvarchar(255)," &
                                    "C3   nvarchar(255),C4   nvarchar(255),C5   nvarchar(255),C6   nvarchar(255),C7   nvarchar(255),WorkCode nvarchar(100),CONSTRAINT [PK_" & TableName & "_1] PRIMARY KEY CLUSTERED " &
                                    "([UserId] ASC,[LogDate] ASC)WITH (PAD_INDEX  = OFF, IGNORE_DUP_KEY = OFF) ON [PRIMARY]) ON [PRIMARY] "

                                    cmdCreateTable.CommandText = Query
                                    cmdCreateTable.CommandType = CommandType.Text
                                    cmdCreateTable.Connection = Conn
                                    cmdCreateTable.ExecuteNonQuery()


                                Case "319"
                                    ' AUTOINCREMENT numbers DeviceLogId here, and the same
                                    ' composite primary key applies.
                                    Query = "CREATE TABLE " & TableName & " (DeviceLogId AUTOINCREMENT Not Null, DownloadDate  Datetime, DeviceId Number, UserId Text(50) Not Null,LogDate Datetime Not Null" &
                                    ",Direction   Text(100),AttDirection   Text(255),C1   Text(255)," &
                                    "C2   Text(255),C3   Text(255),C4   Text(255)," &
                                    "C5   Text(255),C6   Text(255),C7   Text(255),WorkCode Text(100),Constraint " & TableName & "_PK " &
                                    "Primary Key (UserId, LogDate))"

                                    cmdCreateTable.CommandText = Query
                                    cmdCreateTable.CommandType = CommandType.Text
                                    cmdCreateTable.Connection = Conn
                                    cmdCreateTable.ExecuteNonQuery()
                            End Select

                        Catch ex As Exception

                        End Try
                    End If
                    ' Recording the month after the attempt lets later lines in the same month
                    ' skip creation.
                    Mnth = CDate(deviceLog.LogDateInString).Month
                    Yr = CDate(deviceLog.LogDateInString).Year

                    Try

                        ' OLE DB binds "?" by position, so the AddWithValue calls below must stay
                        ' in this order: device code for UserId, then WorkCode, then Swipe into
                        ' C4, then VerifyMode into C5.
                        Query = "Insert into " & TableName & "(DeviceId,LogDate,UserId,Direction,DownloadDate,WorkCode,C1,C4,C5) " &
                        "values(" & deviceLog.DeviceId & ",'" & deviceLog.LogDateInString & "',?," &
                        "'" & direction & "','" & deviceLog.DownloadDate & "'," &
                            "?,'" & deviceLog.DeviceDirection & "',?,?)"

                        ' Direction gets the device-derived value while C1 keeps the line's own
                        ' in/out. DeviceId, LogDate and DownloadDate are embedded as literals and
                        ' only four values are bound.
                        Dim cmdInsertData As OleDb.OleDbCommand
                        cmdInsertData = New OleDb.OleDbCommand(Query)
                        cmdInsertData.CommandType = CommandType.Text
                        cmdInsertData.Connection = Conn
                        ' RefineQueryForWeb is applied to every query run here except the CREATE
                        ' TABLE and trigger statements.
                        cmdInsertData.CommandText = RefineQueryForWeb(cmdInsertData.CommandText, Conn)
                        cmdInsertData.Parameters.AddWithValue("?", Trim(deviceLog.DeviceEmpCode))
                        cmdInsertData.Parameters.AddWithValue("?", "" & deviceLog.WorkCode)
                        cmdInsertData.Parameters.AddWithValue("?", "" & Swipe)
                        cmdInsertData.Parameters.AddWithValue("?", "" & VerifyMode)
                        cmdInsertData.ExecuteNonQuery()
                        cmdInsertData.Dispose()
                        ' Set only after an insert succeeds, and never cleared by a later failing
                        ' line.
                        isDirty = True

                        ' For Employee Id and Employee Code condition start

                        Dim CmdEmployeeDevice As OleDb.OleDbCommand = New OleDb.OleDbCommand("Select EmployeeId From Employees Where EmployeeCodeInDevice=? ")
                        CmdEmployeeDevice.CommandType = CommandType.Text
                        CmdEmployeeDevice.Connection = Conn
                        CmdEmployeeDevice.CommandText = RefineQueryForWeb(CmdEmployeeDevice.CommandText, Conn)
                        ' This lookup runs only after a successful insert, because a key violation
                        ' jumps to the Catch first. A placeholder is created only when no employee
                        ' has this EmployeeCodeInDevice.
                        CmdEmployeeDevice.Parameters.AddWithValue("?", Trim(deviceLog.DeviceEmpCode))
                        Dim drEmployeeDevice As OleDb.OleDbDataReader = CmdEmployeeDevice.ExecuteReader()

                        If Not drEmployeeDevice.Read() Then
                            ' The placeholder reuses the device code as code, name and device
                            ' code, with ids 1, HolidayGroup -1 and ShiftGroupId 0.
                            Dim EmpDetails As Employee = New Employee()

                            EmpDetails.EmployeeCode = Trim(deviceLog.DeviceEmpCode)
                            EmpDetails.EmployeeName = Trim(deviceLog.DeviceEmpCode)
                            EmpDetails.DeviceCode = Trim(deviceLog.DeviceEmpCode)
                            ' The code is split into a text part and a number part: StringCode is
                            ' bound as a parameter, while NumericCode is embedded as a quoted
                            ' literal.
                            CommonFunctions.BreakStringIntoStringandNumber(EmpDetails.EmployeeCode, EmpDetails.StringCode, EmpDetails.NumericCode)
                            EmpDetails.CompanySName = "Default"
                            EmpDetails.CompanyId = 1
                            EmpDetails.DepartmentSName = "Default"
                            EmpDetails.DepartmentId = 1
                            EmpDetails.CategorySName = "Default"
                            EmpDetails.CategoryId = 1
                            EmpDetails.EmployementType = "Permanent"
                            EmpDetails.Gender = "Male"
                            EmpDetails.Status = "Working"
                            EmpDetails.Designation = ""
                            EmpDetails.HolidayGroup = -1
                            EmpDetails.Grade = ""
                            EmpDetails.ShiftGroupId = 0
                            EmpDetails.Team = ""

                            Dim sbEmployee As New StringBuilder

                            ' The four "?" placeholders are bound in order below: name, code,
                            ' EmployeeCodeInDevice, then StringCode. HolidayGroup, ShiftGroupId
                            ' and ShiftRosterId go in unquoted, and RecordStatus is the literal 1.
                            sbEmployee.Append("Insert into Employees(EmployeeName,EmployeeCode,Gender,CompanyId,DepartmentId,Designation,CategoryId,EmployementType,Status,DOJ,DOR,DOC,EmployeeCodeInDevice,StringCode,NumericCode,Location,Grade,Team,HolidayGroup,ShiftGroupId,ShiftRosterId,RecordStatus) values(?,?,'")
                            sbEmployee.Append(Trim(EmpDetails.Gender))
                            sbEmployee.Append("','")
                            sbEmployee.Append(EmpDetails.CompanyId)
                            sbEmployee.Append("','")
                            sbEmployee.Append(EmpDetails.DepartmentId)
                            sbEmployee.Append("','")
                            sbEmployee.Append(EmpDetails.Designation)
                            sbEmployee.Append("','")
                            sbEmployee.Append(EmpDetails.CategoryId)
                            sbEmployee.Append("','")
                            sbEmployee.Append(EmpDetails.EmployementType)
                            sbEmployee.Append("','")
                            sbEmployee.Append(EmpDetails.Status)
                            sbEmployee.Append("','")
                            ' DOJ, DOR, DOC, Location and ShiftRosterId are not set above, so they
                            ' carry whatever a new Employee holds.
                            sbEmployee.Append(EmpDetails.DOJ.ToString("yyyy-MM-dd"))
                            sbEmployee.Append("','")
                            sbEmployee.Append(EmpDetails.DOR.ToString("yyyy-MM-dd"))
                            sbEmployee.Append("','")
                            sbEmployee.Append(EmpDetails.DOC.ToString("yyyy-MM-dd"))
                            sbEmployee.Append("',?,?,'")
                            sbEmployee.Append(EmpDetails.NumericCode)
                            sbEmployee.Append("','")
                            sbEmployee.Append(EmpDetails.Location)
                            sbEmployee.Append("','")
                            sbEmployee.Append(EmpDetails.Grade)
                            sbEmployee.Append("','")
                            sbEmployee.Append(EmpDetails.Team)
                            sbEmployee.Append("',")
                            sbEmployee.Append(EmpDetails.HolidayGroup)
                            sbEmployee.Append(",")
                            sbEmployee.Append(EmpDetails.ShiftGroupId)
                            sbEmployee.Append(",")
                            sbEmployee.Append(EmpDetails.ShiftRosterId)
                            sbEmployee.Append(",1)")
                            Dim empQuery As String = sbEmployee.ToString()

                            Dim cmdInsertEmployee As OleDb.OleDbCommand
                            cmdInsertEmployee = New OleDb.OleDbCommand
                            cmdInsertEmployee.Connection = Conn
                            cmdInsertEmployee.CommandText = RefineQueryForWeb(empQuery, Conn)
                            cmdInsertEmployee.Parameters.AddWithValue("?", Trim(EmpDetails.EmployeeName))
                            cmdInsertEmployee.Parameters.AddWithValue("?", Trim(EmpDetails.EmployeeCode))
                            cmdInsertEmployee.Parameters.AddWithValue("?", Trim(EmpDetails.DeviceCode))
                            cmdInsertEmployee.Parameters.AddWithValue("?", "" & EmpDetails.StringCode)

                            cmdInsertEmployee.ExecuteNonQuery()
                            cmdInsertEmployee.Dispose()
                        End If
                        drEmployeeDevice.Close()
                        CmdEmployeeDevice.Dispose()
                    Catch ex As Exception
                        ' Overwriting strData means the caller gets back the last failing line
                        ' rather than the batch.
                        strData = strLines(line)
                        ' The match is on message text. A blank message marks the line as a
                        ' duplicate and the loop continues, and the parallel upload below still
                        ' runs for it.
                        If ex.Message.ToUpper().Contains("PRIMARY KEY") Then
                            objErrorObj = New ErrorObj()
                            objErrorObj.Message = ""
                        ElseIf ex.Message.ToUpper().Contains("UNIQUE CONSTRAINT") Then
                            objErrorObj = New ErrorObj()
                            objErrorObj.Message = ""
                        Else
                            ' Any other error ends the batch. Lines already inserted stay stored,
                            ' and isDirty still reflects them.
                            objErrorObj = New ErrorObj()
                            objErrorObj.Message = "AddDeviceLogsToDB Web: " & ex.Message
                            Conn.Close()
                            Conn.Dispose()
                            Exit Sub
                        End If
                    End Try

                    ' This check sits outside the inner Try, so duplicates are also sent, and the
                    ' target's own existence query decides whether anything is written.
                    If oParallelDatabaseDetails.IsParallelDatabaseDowload <> 0 Then
                        UploadLogsToParallelDatabase(deviceLog, oParallelDatabaseDetails)
                    End If

                End If
            Next
        Catch ex As Exception
            ' This handler covers failures outside the inner Try, such as opening the connection,
            ' parsing a date or the device lookup.
            If (Conn.State <> ConnectionState.Closed) Then
                Conn.Close()
            End If
            Conn.Dispose()
            objErrorObj = New ErrorObj()
            objErrorObj.Message = "AddDeviceLogsToDB Web: " & ex.Message
            Exit Sub
        End Try

        If Conn.State <> ConnectionState.Closed Then Conn.Close()
        Conn.Dispose()
    End Sub

    ''' <summary>
    ''' Maps one log onto the configured target column names. It builds a column list and a value
    ''' list in the same fixed order, plus an existence query on the code and date/time columns. It
    ''' then picks a connection string by database type and hands everything to a helper. Every
    ''' exception is swallowed, so a failed copy never interrupts the main import.
    ''' </summary>
    Private Shared Sub UploadLogsToParallelDatabase(ByVal objDeviceLogs As DeviceLogs, ByVal oParallelDatabaseDetails As ParallelDatabaseDetails)
        Dim stringValues As String = ""
        ' Nine-character codes lose their first character, so "012345678" becomes "12345678". The
        ' change is made on the passed object before any check.
        If objDeviceLogs.DeviceEmpCode.Length = 9 Then
            objDeviceLogs.DeviceEmpCode = objDeviceLogs.DeviceEmpCode.Substring(1)
        End If

        Dim param As ParallelDatabaseDetails = oParallelDatabaseDetails

        ' The employee code and work code go into the SQL without quotes, so a non-digit value
        ' skips the upload for this line entirely.
        If param.EmployeeCode <> "" AndAlso Not IsDigitsOnly(objDeviceLogs.DeviceEmpCode) Then
            Exit Sub
        End If
        If param.WorkCode <> "" AndAlso Not IsDigitsOnly(objDeviceLogs.WorkCode) Then
            Exit Sub
        End If

        Try
            stringValues = "Insert Into " + param.TableName + "("
            ' "where 1=1" lets every condition start with " and". Only the code and date/time
            ' columns take part, not direction, work code or reserved fields.
            Dim stringSelect As String = "Select 1 from " + param.TableName + " where 1=1"

            Dim objErrorObj1 As ErrorObj = New ErrorObj()

            If param.EmployeeCode <> "" Then
                stringValues = stringValues + param.EmployeeCode & ","
                stringSelect = stringSelect + " and " + param.EmployeeCode + "=" + objDeviceLogs.DeviceEmpCode
            End If
            If param.LogDateTime <> "" Then
                stringValues = stringValues + param.LogDateTime & ","
                stringSelect = stringSelect + " and " + param.LogDateTime + "='" + CDate(objDeviceLogs.LogDateInString).ToString(param.LogDateTimeFormat) + "'"
            End If
            If param.LogDate <> "" Then
                stringValues = stringValues + param.LogDate & ","
                stringSelect = stringSelect + " and " + param.LogDate + "='" + CDate(objDeviceLogs.LogDateInString).ToString(param.LogDateFormat) + "'"
            End If
            If param.LogTime <> "" Then
                stringValues = stringValues + param.LogTime & ","
                stringSelect = stringSelect + " and " + param.LogTime + "='" + CDate(objDeviceLogs.LogDateInString).ToString(param.LogTimeFormat) + "'"
            End If
            If param.Direction <> "" Then
                stringValues = stringValues + param.Direction & ","
            End If
            If param.WorkCode <> "" Then
                stringValues = stringValues + param.WorkCode & ","
            End If
            ' A reserved field is included only when its flag is nonzero and its column name is
            ' set. Its value is taken from the configuration as-is, unquoted.
            If param.IsReservedField1 <> 0 Then
                If param.ReservedField1 <> "" Then
                    stringValues = stringValues + param.ReservedField1 & ","
                End If
            End If
            If param.IsReservedField2 <> 0 Then
                If param.ReservedField2 <> "" Then
                    stringValues = stringValues + param.ReservedField2 & ","
                End If
            End If
            ' This removes the trailing comma, so "EmpCode,LogDT," becomes "EmpCode,LogDT) ". With
            ' no column configured, LastIndexOf returns -1 and Remove throws, which the empty
            ' Catch absorbs, so nothing is uploaded.
            stringValues = stringValues.Remove(stringValues.LastIndexOf(",")) + ") "
            stringValues = stringValues + "Values("
            ' Values follow the same order and conditions as the column names above, which keeps
            ' the two lists aligned, so any change must be made in both places.
            If param.EmployeeCode <> "" Then
                stringValues = stringValues + objDeviceLogs.DeviceEmpCode & ","
            End If
            If param.LogDateTime <> "" Then
                ' Each date part uses its own configured format string. With LogTimeFormat
                ' "HH:mm", a log at 08:15:30 is written as '08:15'.
                stringValues = stringValues & "'" & CDate(objDeviceLogs.LogDateInString).ToString(param.LogDateTimeFormat) & "',"
            End If
            If param.LogDate <> "" Then
                stringValues = stringValues & "'" & CDate(objDeviceLogs.LogDateInString).ToString(param.LogDateFormat) & "',"
            End If
            If param.LogTime <> "" Then
                stringValues = stringValues & "'" & CDate(objDeviceLogs.LogDateInString).ToString(param.LogTimeFormat) & "',"
            End If
            If param.Direction <> "" Then
                ' Only the exact direction "in" maps to InValue; every other value, including
                ' blank, maps to OutValue.
                stringValues = stringValues + "'" + IIf(objDeviceLogs.DeviceDirection = "in", param.InValue, param.OutValue) + "',"
            End If
            If param.WorkCode <> "" Then
                stringValues = stringValues + objDeviceLogs.WorkCode & ","
            End If
            If param.IsReservedField1 <> 0 Then
                If param.ReservedField1 <> "" Then
                    stringValues = stringValues + param.ReservedField1Value & ","
                End If
            End If
            If param.IsReservedField2 <> 0 Then
                If param.ReservedField2 <> "" Then
                    stringValues = stringValues + param.ReservedField2Value & ","
                End If
            End If
            stringValues = stringValues.Remove(stringValues.LastIndexOf(",")) + ") "
            Dim DatabaseTypeName As String = ""
            Dim DatabasePassword = Encryption64.Decrypt(param.DatabasePassword, "ENCRYPTION_KEY_PLACEHOLDER")
            Dim sqlConnectionString As String = ""
            ' DatabaseType is matched as exact text. An unrecognised type leaves the connection
            ' string empty and still calls the generic helper.
            If param.DatabaseType = "Oracle" Then
                DatabaseTypeName = "OraOLEDB.Oracle"
                ' The Oracle provider gets a full connect descriptor built from server, port and
                ' service name instead of an alias.
                Dim servicename As String = "(DESCRIPTION=(ADDRESS_LIST=(ADDRESS=(PROTOCOL=TCP)(HOST=" + param.ServerName + ")(PORT=" + param.Port + ")))" + "(CONNECT_DATA=(SERVICE_NAME=" + param.Service + ")))"
                sqlConnectionString = "Provider=" + DatabaseTypeName + ";User ID= " & Trim(param.DatabaseUserName) & ";password= " & DatabasePassword & ";Data Source= " + servicename
            ElseIf param.DatabaseType = "MS SQL Server" Then
                ' An empty user name selects integrated security; otherwise uid and the decrypted
                ' password are used.
                Dim Authentication As String = IIf(param.DatabaseUserName = "", "Windows Authentication", "SQL Server Authentication")
                If Authentication <> "Windows Authentication" Then
                    DatabaseTypeName = "sqloledb"
                    sqlConnectionString = "Provider=" + DatabaseTypeName + ";Server=" & param.ServerName & ";database=" & param.DatabaseName & ";uid=" & param.DatabaseUserName & ";password=" & DatabasePassword
                Else
                    DatabaseTypeName = "sqloledb"
                    sqlConnectionString = "Provider=" + DatabaseTypeName + ";Server=" & param.ServerName & ";database=" & param.DatabaseName & ";Integrated Security  = true;Integrated Security  = sspi"
                End If
            ElseIf param.DatabaseType = "My Sql" Then
                ' This is an ODBC driver string rather than an OLE DB provider, which is why this
                ' type goes to its own helper below.
                sqlConnectionString = "DRIVER={MySQL ODBC 5.1 Driver};SERVER=" & param.ServerName & ";Port=" & param.Port & ";DATABASE=" & param.DatabaseName & ";UID=" & param.DatabaseUserName & ";PASSWORD=" & DatabasePassword & ";"
            End If
            objErrorObj1.Message = ""
            If param.DatabaseType = "My Sql" Then
                AddDeviceLogsToParallelMySqlDatabase(stringValues, stringSelect, sqlConnectionString, objErrorObj1)
            Else
                AddDeviceLogsToParallelDatabase(stringValues, stringSelect, sqlConnectionString, objErrorObj1)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns False for Nothing or empty, and accepts only the ASCII characters 0 to 9. So "007"
    ''' passes, while "-5", " 7" and "1.0" fail.
    ''' </summary>
    Private Shared Function IsDigitsOnly(ByVal value As String) As Boolean
        If String.IsNullOrEmpty(value) Then Return False
        For Each c As Char In value
            If c < "0"c OrElse c > "9"c Then Return False
        Next
        Return True
    End Function

#End Region

#End Region


End Class
