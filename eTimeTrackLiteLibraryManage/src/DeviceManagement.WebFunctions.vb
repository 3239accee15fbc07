' Shared database routines for the device web side: they record device error messages, store a
' device's OpStamp, look up devices by serial number, save an employee's profile and biometric
' templates, and store attendance punches. Each method opens its own connection through setupDB1
' and builds SQL text by concatenation, doubling any single quotes. It passes that text through
' RefineQueryForWeb and closes and disposes the connection in Finally. Exceptions are caught, and
' their message is written into the ErrorObj argument instead of reaching the caller. Punches go
' into per-month tables named from the log date, which AddDeviceLogsForWeb creates when needed
' before inserting.
Imports eTimeTrackLiteLibrary.Data.Common
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports eTimeTrackLiteLibrary.Data.Master
Imports eTimeTrackLiteLibrary.Util.Conversions
Imports Microsoft.VisualBasic
Imports System.Text.RegularExpressions
Partial Public Class DeviceManagement
    Inherits DatabaseConnection

#Region "Class Functions"

#Region "Insertion Functions"
    ''' <summary>
    ''' Appends one row to DeviceErrorMessages, with all four values stored as quoted text,
    ''' CreatedDate included. objError must already be an instance, because only its Message is
    ''' assigned on failure; on success it is left untouched.
    ''' </summary>
    Shared Sub AddDeviceErrorMessage(ByVal SerialNumber As String, ByVal ErrorMessage As String, ByVal LogStream As String, ByVal CreatedDate As String, ByRef objError As eTimeTrackLiteLibrary.Data.Common.ErrorObj)

        Dim objOleDbConnection As OleDbConnection

        Try

            ' setupDB1 receives the unassigned connection and must fill it, since Open is called
            ' on it right after.
            setupDB1(objOleDbConnection)
            objOleDbConnection.Open()

            Dim objOleDBCommand As New OleDbCommand
            objOleDBCommand.CommandType = CommandType.Text
            objOleDBCommand.Connection = objOleDbConnection
            ' Each single quote in an argument is doubled so the value stays inside its quoted
            ' literal; for example, ab'c is written as ab''c.
            objOleDBCommand.CommandText = "insert into DeviceErrorMessages(SerialNumber,ErrorMessage,LogStream,CreatedDate) values('" & Replace(SerialNumber, "'", "''") & "','" & Replace(ErrorMessage, "'", "''") & "','" & Replace(LogStream, "'", "''") & "','" & Replace(CreatedDate, "'", "''") & "')"

            ' The finished text goes through RefineQueryForWeb with the open connection before it
            ' runs; every statement in this class except the table-creation DDL takes this step.
            objOleDBCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDBCommand.CommandText, objOleDbConnection)

            objOleDBCommand.ExecuteNonQuery()

            objOleDBCommand.Dispose()

        Catch ex As Exception

            objError.Message = ex.Message

        Finally

            ' Closing only when the state is not Closed lets this Finally serve both the success
            ' path and a failure in Open or in the command.
            If objOleDbConnection.State <> ConnectionState.Closed Then

                objOleDbConnection.Close()

            End If

            objOleDbConnection.Dispose()

        End Try

    End Sub

#End Region

#Region "Manipulation Functions"
    ''' <summary>
    ''' Writes the given OpStamp onto every Devices row whose SerialNumber matches. An unknown
    ''' serial changes nothing and reports no error. OpStamp is ByRef but is only read here.
    ''' </summary>
    Shared Sub UpdateDeviceOpStampBySerialNumber(ByVal SerialNumber As String, ByRef OpStamp As String, ByRef objErrorObj As eTimeTrackLiteLibrary.Data.Common.ErrorObj)

        Dim objOleDbConnection As OleDbConnection

        Try

            setupDB1(objOleDbConnection)
            objOleDbConnection.Open()

            Dim objOleDBCommand As New OleDbCommand
            objOleDBCommand.CommandType = CommandType.Text
            objOleDBCommand.Connection = objOleDbConnection
            objOleDBCommand.CommandText = "Update Devices set OpStamp='" & Replace(OpStamp, "'", "''") & "' where SerialNumber= '" & Replace(SerialNumber, "'", "''") & "'"

            objOleDBCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDBCommand.CommandText, objOleDbConnection)

            objOleDBCommand.ExecuteNonQuery()

            objOleDBCommand.Dispose()

        Catch ex As Exception

            objErrorObj.Message = ex.Message

        Finally

            If objOleDbConnection.State <> ConnectionState.Closed Then

                objOleDbConnection.Close()

            End If

            objOleDbConnection.Dispose()

        End Try

    End Sub
#End Region

#Region "Lookup Functions"
    ''' <summary>
    ''' IsExists is only ever set to True, when the query returns at least one row. The caller must
    ''' start it at False, because an unknown serial or a failed query leaves whatever value was
    ''' passed in.
    ''' </summary>
    Shared Sub CheckExistenceOfDevice(ByVal SerialNumber As String, ByRef IsExists As Boolean, ByRef objErrorObj As eTimeTrackLiteLibrary.Data.Common.ErrorObj)

        Dim objOleDbConnection As OleDbConnection

        Try

            setupDB1(objOleDbConnection)
            objOleDbConnection.Open()

            Dim objOleDBCommand As New OleDbCommand
            objOleDBCommand.CommandType = CommandType.Text
            objOleDBCommand.Connection = objOleDbConnection
            objOleDBCommand.CommandText = "select * from Devices where SerialNumber= '" & Replace(SerialNumber, "'", "''") & "'"

            objOleDBCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDBCommand.CommandText, objOleDbConnection)

            Dim objOleDbDataReader As OleDbDataReader = objOleDBCommand.ExecuteReader()

            If objOleDbDataReader.Read() = True Then IsExists = True

            objOleDbDataReader.Close()

            objOleDBCommand.Dispose()

        Catch ex As Exception

            objErrorObj.Message = ex.Message

        Finally

            If objOleDbConnection.State <> ConnectionState.Closed Then

                objOleDbConnection.Close()

            End If

            objOleDbConnection.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Reads DeviceId from the first Devices row with this serial number. If none matches, or the
    ''' query fails, DeviceId keeps the caller's value, so callers need to preset a value they can
    ''' recognise as "not found".
    ''' </summary>
    Shared Sub GetDeviceIdBySerialNumber(ByVal SerialNumber As String, ByRef DeviceId As Integer, ByRef objError As eTimeTrackLiteLibrary.Data.Common.ErrorObj)

        Dim objOleDbConnection As OleDbConnection

        Try

            setupDB1(objOleDbConnection)
            objOleDbConnection.Open()

            Dim objOleDBCommand As New OleDbCommand
            objOleDBCommand.CommandType = CommandType.Text
            objOleDBCommand.Connection = objOleDbConnection
            objOleDBCommand.CommandText = "select * from Devices where SerialNumber= '" & Replace(SerialNumber, "'", "''") & "'"

            objOleDBCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDBCommand.CommandText, objOleDbConnection)

            Dim objOleDbDataReader As OleDbDataReader = objOleDBCommand.ExecuteReader()

            ' The column goes through CStr before CInt, so a stored 12 returns 12, while a NULL or
            ' non-numeric value raises and ends up as the error message.
            If objOleDbDataReader.Read() = True Then DeviceId = CInt(CStr(objOleDbDataReader("DeviceId")))


            objOleDbDataReader.Close()

            objOleDBCommand.Dispose()

        Catch ex As Exception

            objError.Message = ex.Message

        Finally

            If objOleDbConnection.State <> ConnectionState.Closed Then

                objOleDbConnection.Close()

            End If

            objOleDbConnection.Dispose()

        End Try

    End Sub
#End Region

#Region "Web Functions"
    ''' <summary>
    ''' Updates the employee's name, device password, card and group, then replaces fingerprint and
    ''' face templates in EmployeesBio. All statements share one connection and run one by one, so a
    ''' failure part way leaves earlier statements applied. A field is written only when it carries
    ''' a value, so callers pass empty or zero placeholders for fields that were not supplied.
    ''' </summary>
    Shared Sub SaveEmployeeBioForWeb(ByVal EmployeeId As Integer, ByVal EmployeeName As String, ByVal Password As String, ByVal Card As String, ByVal [Group] As Integer, ByVal arrFP As ArrayList, ByVal Face As String, ByVal BioVer As String, ByRef objErrorObj As eTimeTrackLiteLibrary.Data.Common.ErrorObj, Optional ByVal FromSensorId As Int32 = -1)

        Dim objOleDbConnection As OleDbConnection

        Try

            setupDB1(objOleDbConnection)
            objOleDbConnection.Open()

            If EmployeeName <> "" Then
                Dim objOleDbCommand As OleDbCommand = New OleDbCommand("Update Employees set EmployeeName='" & Replace(EmployeeName, "'", "''") & "' where EmployeeId=" & EmployeeId)
                objOleDbCommand.CommandType = CommandType.Text
                objOleDbCommand.Connection = objOleDbConnection
                objOleDbCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnection)
                objOleDbCommand.ExecuteNonQuery()
                objOleDbCommand.Dispose()
            End If

            ' A password of "" or "0" counts as not set and leaves the stored password alone.
            If Password <> "" And Password <> "0" Then
                Dim objOleDbCommand As OleDbCommand = New OleDbCommand("Update Employees set EmployeeDevicePassword='" & Replace(Password, "'", "''") & "' where EmployeeId=" & EmployeeId)
                objOleDbCommand.CommandType = CommandType.Text
                objOleDbCommand.Connection = objOleDbConnection
                objOleDbCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnection)
                objOleDbCommand.ExecuteNonQuery()
                objOleDbCommand.Dispose()
            End If

            ' The values "", "0" and "[0000000000]" all count as no card, so none of them
            ' overwrites the stored RFID number.
            If Card <> "" And Card <> "0" And Card <> "[0000000000]" Then
                Dim objOleDbCommand As OleDbCommand = New OleDbCommand("Update Employees set EmployeeRFIDNumber='" & Replace(Card, "'", "''") & "' where EmployeeId=" & EmployeeId)
                objOleDbCommand.CommandType = CommandType.Text
                objOleDbCommand.Connection = objOleDbConnection
                objOleDbCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnection)
                objOleDbCommand.ExecuteNonQuery()
                objOleDbCommand.Dispose()
            End If

            ' Group 0 counts as no group; any other number is written as a quoted literal.
            If [Group] <> 0 Then
                Dim objOleDbCommand As OleDbCommand = New OleDbCommand("Update Employees set EmployeeDeviceGroup='" & [Group] & "' where EmployeeId=" & EmployeeId)
                objOleDbCommand.CommandType = CommandType.Text
                objOleDbCommand.Connection = objOleDbConnection
                objOleDbCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnection)
                objOleDbCommand.ExecuteNonQuery()
                objOleDbCommand.Dispose()
            End If

            '---------------------------------------------------------------------------------------
            ' Save fingerprint templates
            '---------------------------------------------------------------------------------------
            If arrFP.Count > 0 Then

                Dim FingerCounter, FingerId As Integer
                FingerCounter = 0
                ' With FromSensorId = -1, each template's list index becomes its BioId. With any
                ' other value, only the first template is saved, under BioId FromSensorId. For
                ' example, three templates with -1 give BioIds 0, 1 and 2, while three templates
                ' with 6 save only arrFP(0), as BioId 6.
                FingerId = FromSensorId

                Do While (FingerCounter < arrFP.Count)

                    If (FromSensorId = -1) Then FingerId = FingerCounter

                    ' Deleting the existing row for this employee, version and BioId first turns
                    ' the insert into a replace, so repeating the call does not leave two
                    ' templates in one slot.
                    Dim objOleDbCommand As OleDbCommand = New OleDbCommand("Delete from EmployeesBio where EmployeeId=" & EmployeeId & " and BioType='Fingerprint' and BioVersion='" & Replace(BioVer, "'", "''") & "' and BioId=" & FingerId)
                    objOleDbCommand.CommandType = CommandType.Text
                    objOleDbCommand.Connection = objOleDbConnection
                    objOleDbCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnection)
                    objOleDbCommand.ExecuteNonQuery()

                    ' The template is stored as text via CStr, with its quotes doubled like every
                    ' other literal.
                    objOleDbCommand = New OleDbCommand(("Insert into EmployeesBio(EmployeeId,BioType,BioVersion,BioId,Bio) values(" & EmployeeId & ",'Fingerprint','" & Replace(BioVer, "'", "''") & "'," & FingerId & ",'") + Replace(CStr(arrFP.Item(FingerCounter)), "'", "''") + "')")

                    objOleDbCommand.CommandType = CommandType.Text
                    objOleDbCommand.Connection = objOleDbConnection
                    objOleDbCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnection)
                    objOleDbCommand.ExecuteNonQuery()
                    objOleDbCommand.Dispose()

                    FingerCounter += 1
                    ' Leaves after a single pass when a sensor id was given, since that id names
                    ' only one slot.
                    If (FromSensorId <> -1) Then Exit Do
                Loop
            End If

            '---------------------------------------------------------------------------------------
            ' Save face template
            '---------------------------------------------------------------------------------------
            If Face <> "" Then

                ' Only one face template is kept per employee and BioVersion: any earlier one is
                ' deleted, and the new one is inserted with BioId 0.
                Dim objOleDbCommand As OleDbCommand = New OleDbCommand("Delete  from EmployeesBio where EmployeeId=" & EmployeeId & " and BioType='Face' and BioVersion='" & Replace(BioVer, "'", "''") & "'")
                objOleDbCommand.CommandType = CommandType.Text
                objOleDbCommand.Connection = objOleDbConnection
                objOleDbCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnection)
                objOleDbCommand.ExecuteNonQuery()
                objOleDbCommand.Dispose()

                objOleDbCommand = New OleDbCommand("Insert into EmployeesBio(EmployeeId,BioType,BioVersion,BioId,Bio) values(" & EmployeeId & ",'Face','" & Replace(BioVer, "'", "''") & "',0,'" & Replace(Face, "'", "''") & "')")
                objOleDbCommand.CommandType = CommandType.Text
                objOleDbCommand.Connection = objOleDbConnection
                objOleDbCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnection)
                objOleDbCommand.ExecuteNonQuery()
                objOleDbCommand.Dispose()
            End If

        Catch ex As Exception
            objErrorObj.Message = ex.Message
        Finally
            If objOleDbConnection.State <> ConnectionState.Closed Then
                objOleDbConnection.Close()
            End If
            objOleDbConnection.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Stores one punch. It resolves the direction from the device's setting and reports
    ''' "duplicate" if the same UserId and LogDate already exist in DeviceLogs or in the month
    ''' table. Otherwise it creates the month table if needed, inserts the row, removes older copies
    ''' and stamps the device's LastLogDownloadDate. objError is replaced with a new ErrorObj on
    ''' every path, so callers read the outcome from that fresh object.
    ''' </summary>
    Shared Sub AddDeviceLogsForWeb(ByVal objDeviceLogs As eTimeTrackLiteLibrary.Data.Master.DeviceLogs, ByRef objError As eTimeTrackLiteLibrary.Data.Common.ErrorObj)

        Dim objOleDbConnection As OleDbConnection

        ' Stays Nothing when the device row is missing or its DeviceDirection is none of the four
        ' values checked below.
        Dim Direction As String


        Try

            setupDB1(objOleDbConnection)
            objOleDbConnection.Open()

            '---Get Punch Direction
            Dim objOleDbCommand As OleDbCommand
            objOleDbCommand = New OleDbCommand("Select DeviceDirection from Devices where DeviceId=" & objDeviceLogs.DeviceId)
            objOleDbCommand.CommandType = CommandType.Text
            objOleDbCommand.Connection = objOleDbConnection
            objOleDbCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnection)
            Dim objOleDbDataReader0 As OleDbDataReader = objOleDbCommand.ExecuteReader()

            If (objOleDbDataReader0.Read()) Then

                Dim DeviceDirection As Object
                DeviceDirection = objOleDbDataReader0("DeviceDirection")

                ' Devices set to in or out force that direction. An altinout device stores an
                ' empty direction, and an inout device keeps the direction the log itself reports.
                If DeviceDirection = "in" Then
                    Direction = "in"
                ElseIf DeviceDirection = "out" Then
                    Direction = "out"
                ElseIf DeviceDirection = "altinout" Then
                    Direction = ""
                ElseIf DeviceDirection = "inout" Then
                    Direction = objDeviceLogs.DeviceDirection
                End If

            End If
            objOleDbCommand.Dispose()
            objOleDbDataReader0.Close()

            Dim objOleDbDataReader As OleDbDataReader

            ' The first duplicate check looks in the DeviceLogs table itself, matching UserId and
            ' LogDate as text.
            objOleDbCommand = New OleDbCommand("Select 1 from DeviceLogs where UserId='" & Replace(objDeviceLogs.DeviceEmpCode, "'", "''") & "' and LogDate='" & Replace(objDeviceLogs.LogDateInString, "'", "''") & "'")
            objOleDbCommand.CommandType = CommandType.Text
            objOleDbCommand.Connection = objOleDbConnection
            objOleDbCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnection)
            objOleDbDataReader = objOleDbCommand.ExecuteReader()

            If objOleDbDataReader.Read() = False Then
                objOleDbCommand.Dispose()
                objOleDbDataReader.Close()

                Dim monthno, yearno As Integer
                Dim structureName As String
                ' The table name uses the month and year of the parsed log date without zero
                ' padding; for example, a date in month 7 gives DeviceLogs_7_ followed by the
                ' year. An unparsable LogDateInString throws here and is reported through
                ' objError.
                monthno = Convert.ToDateTime(objDeviceLogs.LogDateInString).Month
                yearno = Convert.ToDateTime(objDeviceLogs.LogDateInString).Year
                structureName = monthno & "_" & yearno
                structureName = "DeviceLogs_" & structureName

                ' Creation is attempted for every punch that passes the first check. When the
                ' month table already exists, the CREATE fails and the empty Catch absorbs it, so
                ' the duplicate check and insert below still run.
                Try
                    Dim st1 As String

                    objOleDbCommand = New OleDbCommand
                    ' DBTypeCode selects the DDL syntax. Every branch makes the same columns with
                    ' (UserId, LogDate) as primary key, the pair the duplicate checks match on.
                    ' Any other code creates nothing here.
                    Select Case DatabaseConnection.DBTypeCode
                        Case "123"
                            st1 = "CREATE TABLE " & structureName & " (DeviceLogId NUMBER(10,0) NOT NULL ENABLE, DownloadDate  DATE, DeviceId NUMBER(10,0), UserId VARCHAR2(50) NOT NULL ENABLE,LogDate DATE NOT NULL ENABLE,Direction   VARCHAR2(100),AttDirection   VARCHAR2(255),C1   VARCHAR2(255),C2   VARCHAR2(255),C3   VARCHAR2(255),C4   VARCHAR2(255),C5   VARCHAR2(255),C6   VARCHAR2(255),C7   VARCHAR2(255),WorkCode VARCHAR2(100)," & _
                            "Constraint " & structureName & "_PK Primary Key (UserId, LogDate))"
                            objOleDbCommand.CommandText = st1
                            objOleDbCommand.CommandType = CommandType.Text
                            objOleDbCommand.Connection = objOleDbConnection
                            objOleDbCommand.ExecuteNonQuery()

                            ' The table in this branch has no self-numbering column, so a row
                            ' trigger fills DeviceLogId with the current maximum plus one (1 for
                            ' an empty table) whenever an insert leaves it null.
                            st1 = "CREATE OR REPLACE TRIGGER TGR_" & structureName.ToUpper & " BEFORE insert on " & structureName.ToUpper & " for each row " & _
                            " WHEN (new.DeviceLogId IS NULL) begin SELECT (SELECT NVL(MAX(DeviceLogId),0)+1 " & _
                             " FROM " & structureName.ToUpper & ") INTO   :new.DeviceLogId FROM   dual; end;"
                            objOleDbCommand.CommandText = st1
                            objOleDbCommand.CommandType = CommandType.Text
                            objOleDbCommand.Connection = objOleDbConnection
                            objOleDbCommand.ExecuteNonQuery()

                            ' The trigger is switched on explicitly after it is created.
                            st1 = "ALTER TRIGGER  TGR_" & structureName.ToUpper & " ENABLE"
                            objOleDbCommand.CommandText = st1
                            objOleDbCommand.CommandType = CommandType.Text
                            objOleDbCommand.Connection = objOleDbConnection
                            objOleDbCommand.ExecuteNonQuery()


                        Case "789"
                            ' Here DeviceLogId numbers itself through IDENTITY(1,1), starting at
                            ' 1, so the insert below never supplies it.
                            st1 = "CREATE TABLE " & structureName & " (DeviceLogId int IDENTITY(1,1) NOT NULL, DownloadDate  datetime NULL, DeviceId int NULL, UserId nvarchar(50) NOT NULL,LogDate datetime NOT NULL,Direction   nvarchar(100),AttDirection   nvarchar(255),C1   nvarchar(255),C2   nvarchar(255),C3   nvarchar(255),C4   nvarchar(255),C5   nvarchar(255),C6   nvarchar(255),C7   nvarchar(255),WorkCode nvarchar(100)," & _
                            "CONSTRAINT [PK_" & structureName & "_1] PRIMARY KEY CLUSTERED ([UserId] ASC,[LogDate] ASC)WITH (PAD_INDEX  = OFF, IGNORE_DUP_KEY = OFF) ON [PRIMARY]) ON [PRIMARY] "
                            objOleDbCommand.CommandText = st1
                            objOleDbCommand.CommandType = CommandType.Text
                            objOleDbCommand.Connection = objOleDbConnection
                            objOleDbCommand.ExecuteNonQuery()


                        Case "319"
                            ' AUTOINCREMENT gives DeviceLogId its own numbering in this branch, so
                            ' the insert below leaves it out.
                            st1 = "CREATE TABLE " & structureName & " (DeviceLogId AUTOINCREMENT Not Null, DownloadDate  Datetime, DeviceId Number, UserId Text(50) Not Null,LogDate Datetime Not Null,Direction   Text(100),AttDirection   Text(255),C1   Text(255),C2   Text(255),C3   Text(255),C4   Text(255),C5   Text(255),C6   Text(255),C7   Text(255),WorkCode Text(100)," & _
                            "Constraint " & structureName & "_PK Primary Key (UserId, LogDate))"
                            objOleDbCommand.CommandText = st1
                            objOleDbCommand.CommandType = CommandType.Text
                            objOleDbCommand.Connection = objOleDbConnection
                            objOleDbCommand.ExecuteNonQuery()

                    End Select

                Catch ex As Exception
                End Try

                ' A second duplicate check runs against the month table, since the punch may
                ' already be stored there even when DeviceLogs holds no copy.
                objOleDbCommand = New OleDbCommand("Select 1 from " & structureName & " where UserId='" & Replace(objDeviceLogs.DeviceEmpCode, "'", "''") & "' and LogDate='" & Replace(objDeviceLogs.LogDateInString, "'", "''") & "'")
                objOleDbCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnection)
                objOleDbCommand.CommandType = CommandType.Text
                objOleDbCommand.Connection = objOleDbConnection
                ' Recs is True only when the scalar query returns a value above zero, which means
                ' a matching row exists.
                Dim Recs As Boolean = objOleDbCommand.ExecuteScalar() > 0

                If Not Recs Then

                    ' The resolved device direction goes into Direction. C1 keeps the direction
                    ' the log reported, C4 the punch direction id and C5 the verify mode. UserId
                    ' is trimmed before storing.
                    objOleDbCommand = New OleDbCommand("Insert into " & structureName & "(DeviceId,LogDate,UserId,Direction,DownloadDate,WorkCode,C1,C4,C5) values(" & objDeviceLogs.DeviceId & ",'" & Replace(objDeviceLogs.LogDateInString, "'", "''") & "','" & Replace(Trim(objDeviceLogs.DeviceEmpCode), "'", "''") & "','" & Replace(Direction, "'", "''") & "','" & Replace(objDeviceLogs.DownloadDate, "'", "''") & "','" & Replace(objDeviceLogs.WorkCode, "'", "''") & "','" & Replace(objDeviceLogs.DeviceDirection, "'", "''") & "','" & objDeviceLogs.PunchDirectionId & "','" & objDeviceLogs.VerifyMode & "')")
                    objOleDbCommand.CommandType = CommandType.Text
                    objOleDbCommand.Connection = objOleDbConnection
                    objOleDbCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnection)
                    objOleDbCommand.ExecuteNonQuery()
                    objOleDbCommand.Dispose()

                    ' Rows for this UserId and LogDate are read with the highest DeviceLogId
                    ' first.
                    objOleDbCommand = New OleDbCommand("Select DeviceLogId from " & structureName & " where UserId='" & Replace(objDeviceLogs.DeviceEmpCode, "'", "''") & "' and LogDate='" & Replace(objDeviceLogs.LogDateInString, "'", "''") & "'  order by DeviceLogId desc")
                    objOleDbCommand.CommandType = CommandType.Text
                    objOleDbCommand.Connection = objOleDbConnection
                    objOleDbCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnection)
                    Dim objOleDbDataReader3 As OleDbDataReader = objOleDbCommand.ExecuteReader()
                    ' The first Read consumes the highest DeviceLogId, the row with the newest
                    ' number, so the loop below deletes only the other rows with the same UserId
                    ' and LogDate, and one copy remains.
                    objOleDbDataReader3.Read()


                    ' Each remaining row is removed by its DeviceLogId through a separate command,
                    ' while the reader stays open on the same connection.
                    Do While objOleDbDataReader3.Read

                        Dim objOleDbCommand1 As OleDbCommand
                        objOleDbCommand1 = New OleDbCommand("delete  from " & structureName & " where DeviceLogId=" & objOleDbDataReader3("DeviceLogId"))
                        objOleDbCommand1.CommandType = CommandType.Text
                        objOleDbCommand1.Connection = objOleDbConnection
                        objOleDbCommand.Dispose()
                        objOleDbCommand1.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDbCommand1.CommandText, objOleDbConnection)
                        objOleDbCommand1.ExecuteNonQuery()
                        objOleDbCommand1.Dispose()

                    Loop
                    objOleDbDataReader3.Close()

                    ' The device's LastLogDownloadDate is set to this punch's LogDate, not its
                    ' DownloadDate. Each stored punch overwrites it, so it ends up holding the
                    ' date of the last punch stored.
                    objOleDbCommand = New OleDbCommand("Update Devices set LastLogDownloadDate='" & Replace(objDeviceLogs.LogDateInString, "'", "''") & "'  where DeviceId= " & objDeviceLogs.DeviceId & "")
                    objOleDbCommand.CommandType = CommandType.Text
                    objOleDbCommand.Connection = objOleDbConnection
                    objOleDbCommand.CommandText = DatabaseConnection.RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnection)
                    Dim objOleDbDataReader4 As OleDbDataReader = objOleDbCommand.ExecuteReader()
                    objOleDbDataReader4.Close()
                    objOleDbCommand.Dispose()

                    ' A fresh ErrorObj signals success to the caller.
                    objError = New ErrorObj

                Else

                    ' The punch was found in the month table, so it is reported as a duplicate and
                    ' nothing is written.
                    objError = New ErrorObj
                    objError.Message = "duplicate"

                End If

            Else
                ' The punch was found in DeviceLogs, so it is reported as a duplicate before the
                ' month table is created or queried.
                objError = New ErrorObj
                objError.Message = "duplicate"

            End If

        Catch ex As Exception

            ' Any failure replaces objError with a new object carrying the exception text.
            objError = New ErrorObj

            objError.Message = ex.Message

        Finally
            DatabaseConnection.objOleDBCommand.Dispose()
            If objOleDbConnection.State <> ConnectionState.Closed Then

                objOleDbConnection.Close()

            End If

            objOleDbConnection.Dispose()

        End Try

    End Sub

#End Region

#End Region

End Class
