Imports eTimeTrackLiteLibrary.DatabaseConnection
Imports System.Data.OleDb

Partial Public Class DeviceManagement
    Inherits DatabaseConnection


#Region "Variables"


    Private objErrorObj As New Data.Common.ErrorObj


#End Region

    ''' <summary>
    ''' Every value is turned into a string and bound under the name "?". OleDb matches parameters
    ''' by position, not by name, so callers must add them in the same order as the placeholders
    ''' appear in the command text.
    ''' </summary>
    Private Shared Sub AddTextParameter(ByVal objCommand As OleDbCommand, ByVal Value As Object)
        objCommand.Parameters.AddWithValue("?", Convert.ToString(Value))
    End Sub

    'AddDeviceLogs
    Public Shared Sub AddDeviceLogs(ByVal objDeviceLogs As Data.Master.DeviceLogs, ByRef objError As Data.Common.ErrorObj)
        ' Stores one downloaded punch. The method works out the punch direction from the device's
        ' configured mode and skips the punch if DeviceLogs already holds the same user and time.
        ' Otherwise it makes sure the monthly table exists, inserts the punch and stamps the
        ' device's last download time. It then mirrors the punch into PunchTimeDetails, except on
        ' the Oracle provider. A returned ErrorObj with Message "duplicate" means the punch was
        ' already stored, and an ErrorObj with no message means it was inserted.
        Try
            setupDB()
            ' Reads the device's configured direction mode, which decides the Direction value
            ' stored with the punch.
            Dim objOleDBDeviceDirectionCommand As New OleDbCommand("Select DeviceDirection from Devices where DeviceId=" & objDeviceLogs.DeviceId)
            Dim objOleDBDeviceDirectionDataReader As OleDbDataReader = MyExecuteReader(objOleDBDeviceDirectionCommand)
            Dim LogDirection As String
            Dim DeviceDirection As Object
            If objOleDBDeviceDirectionDataReader.Read Then
                DeviceDirection = objOleDBDeviceDirectionDataReader("DeviceDirection")
                ' "in" and "out" force a fixed direction. "inout" keeps whatever direction the
                ' device reported. "altinout" leaves the direction blank, and the PunchTimeDetails
                ' step later turns a blank into "In/Out" when an earlier punch exists. If no
                ' device row is found or the mode is any other value, LogDirection stays Nothing,
                ' which AddTextParameter binds as an empty string.
                Select Case DeviceDirection
                    Case "in"
                        LogDirection = "in"
                    Case "out"
                        LogDirection = "out"
                    Case "altinout"
                        LogDirection = ""
                    Case "inout"
                        LogDirection = objDeviceLogs.DeviceDirection
                End Select
            End If
            objOleDBDeviceDirectionDataReader.Close()

            ' First duplicate check, run against the main DeviceLogs table. The punch time is
            ' embedded as a #-delimited date literal and the employee code is bound as a
            ' parameter.
            Dim objOleDBCommand As New OleDbCommand("Select 1 from DeviceLogs where UserId=? and LogDate=#" & objDeviceLogs.LogDateInString & "#")
            AddTextParameter(objOleDBCommand, objDeviceLogs.DeviceEmpCode)
            Dim objOleDBDataReader As OleDbDataReader = MyExecuteReader(objOleDBCommand)
            If Not objOleDBDataReader.Read Then
                objOleDBDataReader.Close()

                Dim DeviceLogTable As String = ""
                ' The target table is chosen by the month and year of the punch, parsed from
                ' LogDateInString. The month is not zero-padded, so a month-3 punch goes to
                ' DeviceLogs_3_ followed by the four-digit year.
                Dim CurrentLogMonth As Integer = Convert.ToDateTime(objDeviceLogs.LogDateInString).Month
                Dim CurrentLogYear As Integer = Convert.ToDateTime(objDeviceLogs.LogDateInString).Year

                'Create New table if not exists

                Dim TableSuffix As String = CurrentLogMonth & "_" & CurrentLogYear
                'Add Prefix to table name
                Dim DeviceLogTableName As String = "DeviceLogs_" & TableSuffix

                ' CREATE TABLE is attempted on every call. When the month's table already exists,
                ' the statement throws and the empty Catch absorbs the error, so execution
                ' continues to the checks below. In the branch with a trigger, a failed CREATE
                ' also skips the trigger statements that follow it.
                Try
                    objOleDBCommand = New OleDbCommand
                    ' DBTypeCode picks the DDL dialect. A code that matches none of the cases
                    ' creates nothing, so the monthly table must already exist for the later
                    ' statements to work.
                    Select Case DBTypeCode
                        Case "123"
                            ' The composite primary key on (UserId, LogDate) stops the same user
                            ' and time from being stored twice in one month table.
                            DeviceLogTable = "CREATE TABLE " & DeviceLogTableName & " (DeviceLogId NUMBER(10,0) NOT NULL ENABLE, DownloadDate  DATE, DeviceId NUMBER(10,0), UserId VARCHAR2(50) NOT NULL ENABLE,LogDate DATE NOT NULL ENABLE,Direction   VARCHAR2(100),AttDirection   VARCHAR2(255),C1   VARCHAR2(255),C2   VARCHAR2(255),C3   VARCHAR2(255),C4   VARCHAR2(255),C5   VARCHAR2(255),C6   VARCHAR2(255),C7   VARCHAR2(255),WorkCode VARCHAR2(100),Constraint " & DeviceLogTableName & "_PK Primary Key (UserId, LogDate))"
                            objOleDBCommand.CommandText = DeviceLogTable
                            MyExecuteNonQuery(objOleDBCommand)

                            ' This column type has no auto-numbering, so a trigger assigns
                            ' DeviceLogId as MAX+1 whenever an insert leaves it null. For example,
                            ' if the highest existing id is 7, the next insert gets 8. The table
                            ' name is uppercased here because an unquoted identifier in the CREATE
                            ' is stored in upper case.
                            DeviceLogTable = "CREATE OR REPLACE TRIGGER TGR_" & DeviceLogTableName.ToUpper & " BEFORE insert on " & DeviceLogTableName.ToUpper & " for each row  WHEN (new.DeviceLogId IS NULL) begin SELECT (SELECT NVL(MAX(DeviceLogId),0)+1  FROM " & DeviceLogTableName.ToUpper & ") INTO   :new.DeviceLogId FROM   dual; end;"
                            objOleDBCommand.CommandText = DeviceLogTable
                            MyExecuteNonQuery(objOleDBCommand)

                            ' Explicitly enables the trigger that was just created.
                            DeviceLogTable = "ALTER TRIGGER  TGR_" & DeviceLogTableName.ToUpper & " ENABLE"
                            objOleDBCommand.CommandText = DeviceLogTable
                            MyExecuteNonQuery(objOleDBCommand)
                        Case "789"
                            ' IDENTITY(1,1) numbers DeviceLogId automatically, and a clustered
                            ' primary key on UserId and LogDate enforces one row per user per
                            ' time.
                            DeviceLogTable = "CREATE TABLE " & DeviceLogTableName & " (DeviceLogId int IDENTITY(1,1) NOT NULL, DownloadDate  datetime NULL, DeviceId int NULL, UserId nvarchar(50) NOT NULL,LogDate datetime NOT NULL,Direction   nvarchar(100),AttDirection   nvarchar(255),C1   nvarchar(255),C2   nvarchar(255),C3   nvarchar(255),C4   nvarchar(255),C5   nvarchar(255),C6   nvarchar(255),C7   nvarchar(255),WorkCode nvarchar(100),CONSTRAINT [PK_" & DeviceLogTableName & "_1] PRIMARY KEY CLUSTERED ([UserId] ASC,[LogDate] ASC)WITH (PAD_INDEX  = OFF, IGNORE_DUP_KEY = OFF) ON [PRIMARY]) ON [PRIMARY] "
                            objOleDBCommand.CommandText = DeviceLogTable
                            MyExecuteNonQuery(objOleDBCommand)
                        Case "319"
                            ' AUTOINCREMENT fills DeviceLogId, and the same (UserId, LogDate) key
                            ' is declared as in the other dialects.
                            DeviceLogTable = "CREATE TABLE " & DeviceLogTableName & " (DeviceLogId AUTOINCREMENT Not Null, DownloadDate  Datetime, DeviceId Number, UserId Text(50) Not Null,LogDate Datetime Not Null,Direction   Text(100),AttDirection   Text(255),C1   Text(255),C2   Text(255),C3   Text(255),C4   Text(255),C5   Text(255),C6   Text(255),C7   Text(255),WorkCode Text(100),Constraint " & DeviceLogTableName & "_PK Primary Key (UserId, LogDate))"
                            objOleDBCommand.CommandText = DeviceLogTable
                            MyExecuteNonQuery(objOleDBCommand)

                    End Select
                Catch ex As Exception
                End Try

                ' Second duplicate check, this time against the monthly table. The count comes
                ' back through the ByRef argument of MyExecuteScalar into Exists.
                objOleDBCommand = New OleDbCommand("Select count(1) from " & DeviceLogTableName & " where UserId=? and LogDate=#" & objDeviceLogs.LogDateInString & "#")
                AddTextParameter(objOleDBCommand, objDeviceLogs.DeviceEmpCode)
                Dim Exists As Boolean
                MyExecuteScalar(objOleDBCommand, Exists)
                If Not Exists Then

                    ' The literals DeviceId, LogDate and DownloadDate are written into the text.
                    ' The parameters follow in placeholder order: UserId, then Direction (the
                    ' resolved LogDirection), then WorkCode, C1 (the direction the device
                    ' reported), C4 (PunchDirectionId) and C5 (VerifyMode).
                    objOleDBCommand = New OleDbCommand("Insert into " & DeviceLogTableName & " (DeviceId,LogDate,UserId,Direction,DownloadDate,WorkCode,C1,C4,C5) values(" & objDeviceLogs.DeviceId & ",'" & objDeviceLogs.LogDateInString & "',?,?,'" & _
                                                       objDeviceLogs.DownloadDate & "',?,?,?,?)")
                    AddTextParameter(objOleDBCommand, Trim(objDeviceLogs.DeviceEmpCode))
                    AddTextParameter(objOleDBCommand, LogDirection)
                    AddTextParameter(objOleDBCommand, objDeviceLogs.WorkCode)
                    AddTextParameter(objOleDBCommand, objDeviceLogs.DeviceDirection)
                    AddTextParameter(objOleDBCommand, objDeviceLogs.PunchDirectionId)
                    AddTextParameter(objOleDBCommand, objDeviceLogs.VerifyMode)
                    MyExecuteNonQuery(objOleDBCommand)
                    ' Ids are read newest first, and the first Read passes over the newest row.
                    ' Only an older row with the same UserId and LogDate reaches the delete inside
                    ' the loop.
                    objOleDBCommand = New OleDbCommand("Select DeviceLogId from " & DeviceLogTableName & " where UserId=? and LogDate=#" & objDeviceLogs.LogDateInString & "# order by DeviceLogId desc")
                    AddTextParameter(objOleDBCommand, objDeviceLogs.DeviceEmpCode)
                    Dim drd As OleDbDataReader = MyExecuteReader(objOleDBCommand)
                    drd.Read()
                    While drd.Read

                        Dim objOleDBCommand_1 As New OleDbCommand("delete  from " & DeviceLogTableName & " where DeviceLogId=" & drd.Item("DeviceLogId"))
                        drd.Close()
                        MyExecuteNonQuery(objOleDBCommand_1)
                    End While
                    ' Records the punch's own log time, not DownloadDate, as the device's
                    ' LastLogDownloadDate, which GetLastLogDownloadDate reads back. The statement
                    ' is run through MyExecuteReader, and the reader is closed straight away.
                    Dim objOleDBCommand_2 As New OleDbCommand("Update Devices set LastLogDownloadDate='" & objDeviceLogs.LogDateInString & "'  where DeviceId= " & objDeviceLogs.DeviceId & "")
                    Dim drd1 As OleDbDataReader = MyExecuteReader(objOleDBCommand_2)
                    drd1.Close()

                    ' A fresh ErrorObj with no message tells the caller the insert went through.
                    objError = New Data.Common.ErrorObj
                Else
                    objError = New Data.Common.ErrorObj
                    objError.Message = "duplicate"
                End If
            Else
                objError = New Data.Common.ErrorObj
                objError.Message = "duplicate"
            End If
            ' This step runs for duplicates as well as new punches. Exceptions raised here are
            ' caught locally, so they never replace the result already placed in objError. The
            ' shared connection is still open at this point, which the upload method relies on.
            Try
                If Not DatabaseConnection.objOLEConnection.Provider = "OraOLEDB.Oracle" Then
                    UploadLogsToPunchTimeDetailsTable(objDeviceLogs, LogDirection, objError)
                End If

            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Passes the exception text to the caller. UnloadDB is called here and again in
            ' Finally.
            objError = New Data.Common.ErrorObj
            objError.Message = ex.Message
            UnloadDB(True)
        Finally
            UnloadDB(True)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors a punch into PunchTimeDetails. The method never calls setupDB, so it depends on a
    ''' connection the caller has already opened. The ticket key is the employee code padded with
    ''' zeros to six characters: "42" becomes "000042", and codes of six or more characters are left
    ''' as they are.
    ''' </summary>
    Public Shared Sub UploadLogsToPunchTimeDetailsTable(ByVal objDeviceLogs As Data.Master.DeviceLogs, ByVal PunchDirection As String, ByRef objError As Data.Common.ErrorObj)
        Dim vKey As String = objDeviceLogs.DeviceEmpCode.PadLeft(6, "0"c)
        Dim DeviceName As String = ""

        Dim PunchDateTime As String = objDeviceLogs.LogDateInString
        ' The date-only form of the punch time is used for the same-day serial number lookup
        ' below.
        Dim PunchDate As String = CDate(objDeviceLogs.LogDateInString).ToString("yyyy-MM-dd")
        ' Fetches the INOUT value of this ticket's most recent earlier punch.
        Dim objOleDb2 As New OleDbCommand("select top 1 INOUT from  PunchTimeDetails where  tktno=? and date<#" & objDeviceLogs.LogDateInString & "# order by date desc")
        AddTextParameter(objOleDb2, vKey)
        Dim objOleDbrd2 As OleDbDataReader = MyExecuteReader(objOleDb2)
        ' When an earlier punch exists, a blank direction becomes "In/Out". A direction equal to
        ' the previous one ends the method without inserting, so two consecutive punches in the
        ' same direction produce only one row. When no earlier punch exists, a blank direction
        ' stays blank.
        If objOleDbrd2.Read Then
            If PunchDirection = "" Then
                PunchDirection = "In/Out"
            Else
                If objOleDbrd2.Item("INOUT") = PunchDirection Then Return
            End If
        End If
        objOleDbrd2.Close()
        Dim Sno As String = ""
        ' The serial number is the day's highest sno for this ticket plus one, and a day with no
        ' rows yet starts at 1. For example, if the day already holds sno 1 and 2, the new row
        ' gets 3.
        Dim objcom As New OleDbCommand("Select max(sno) from PunchTimeDetails where tktno=? and Convert(varchar(11), date, 120)=#" & PunchDate & "#")
        AddTextParameter(objcom, vKey)
        Dim drd As OleDbDataReader = MyExecuteReader(objcom)
        If drd.Read Then
            If IsDBNull(drd.Item(0)) Then
                Sno = 1
            Else
                Sno = CType(drd.Item(0), Integer) + 1
            End If

            drd.Close()
            ' The device's short name is stored in the flag column of the new row.
            Dim objcom1 As New OleDbCommand("Select DeviceSName from Devices where DeviceId=" & objDeviceLogs.DeviceId)
            Dim drd1 As OleDbDataReader = MyExecuteReader(objcom1)
            If drd1.Read Then
                DeviceName = drd1.Item(0)
            End If
            drd1.Close()
            ' Inserts only when no row already exists for this ticket at exactly this punch time.
            Dim objOleDbcom4 As New OleDbCommand("Select 1 from PunchTimeDetails where tktno=? and date=#" & objDeviceLogs.LogDateInString & "#")
            AddTextParameter(objOleDbcom4, vKey)
            Dim objOleDbrd4 As OleDbDataReader = MyExecuteReader(objOleDbcom4)
            If Not objOleDbrd4.Read Then
                ' hhmm, tmmm and hh_mm start at 0. The parameters bind in order as tktno, flag
                ' (the device name) and INOUT.
                Dim objOleDbCom As New OleDbCommand("Insert into PunchTimeDetails(tktno,hhmm,tmmm,hh_mm,flag,date,sno,INOUT) values(?," & 0 & "," & 0 & "," & 0 & ",?,'" & PunchDateTime & "'," & Sno & ",?)")
                AddTextParameter(objOleDbCom, vKey)
                AddTextParameter(objOleDbCom, DeviceName)
                AddTextParameter(objOleDbCom, PunchDirection)
                MyExecuteNonQuery(objOleDbCom)
            End If
            objOleDbrd4.Close()
        End If
    End Sub

    'GetLastLogDownloadDate
    Public Shared Sub GetLastLogDownloadDate(ByVal DeviceId As Integer, ByRef LastDownloadLogDate As String, ByRef objError As Data.Common.ErrorObj)
        ' Returns the value that AddDeviceLogs stamps. When no device row matches,
        ' LastDownloadLogDate is left unchanged. A null column fails the conversion to String and
        ' is reported through objError. This method closes and disposes the shared connection
        ' directly instead of calling UnloadDB.
        Dim objOleDBCommand As New OleDbCommand("Select LastLogDownloadDate from Devices where DeviceId=" & DeviceId)
        Try
            setupDB()
            Dim objOleDBDataReader As OleDbDataReader = MyExecuteReader(objOleDBCommand)
            If objOleDBDataReader.Read Then
                LastDownloadLogDate = objOleDBDataReader("LastLogDownloadDate")
            End If
        Catch ex As Exception
            objError = New Data.Common.ErrorObj
            objError.Message = ex.Message
        Finally
            objOleDBCommand.Dispose()
            If Not objOLEConnection.State = ConnectionState.Closed Then objOLEConnection.Close()
            objOLEConnection.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Copies the matching Devices row into the fields of objDevice, and leaves objDevice unchanged
    ''' when no row matches. The Catch writes to objError.Message without creating a new object, so
    ''' the caller must pass an existing ErrorObj.
    ''' </summary>
    Public Shared Sub GetDeviceDetailsById(ByRef objDevice As Data.Master.Device, ByRef objError As Data.Common.ErrorObj)
        Try
            setupDB()
            Dim objOleDBCommand As New OleDbCommand
            objOleDBCommand.CommandText = ("select * from Devices where DeviceId= " & objDevice.DeviceId & "")
            Dim objOleDBDataReader As OleDbDataReader = MyExecuteReader(objOleDBCommand)
            If objOleDBDataReader.Read Then
                objDevice.DeviceFName = objOleDBDataReader("DeviceFName")
                objDevice.DeviceSName = objOleDBDataReader("DeviceSName")
                objDevice.ConnectionType = objOleDBDataReader("ConnectionType")
                objDevice.DeviceDirection = objOleDBDataReader("DeviceDirection")
                objDevice.IpAddress = objOleDBDataReader("IpAddress")
                objDevice.BaudRate = objOleDBDataReader("BaudRate")
                objDevice.ComPort = objOleDBDataReader("ComPort")
                objDevice.SerialNumber = objOleDBDataReader("SerialNumber")
                objDevice.CommKey = objOleDBDataReader("CommKey")
                objDevice.DeviceType = objOleDBDataReader("DeviceType")
                objDevice.DeviceLocation = objOleDBDataReader("DeviceLocation")
            End If
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(True)
        End Try
    End Sub

#Region "Get Functions"

    ''' <summary>
    ''' Uses its own local connection from setupDB1 instead of the shared one. The Finally block
    ''' closes and disposes only that local connection. The first row whose short name matches
    ''' supplies the id, and DeviceId keeps its incoming value when nothing matches.
    ''' </summary>
    Public Shared Sub GetDeviceIdByName(ByVal DeviceName As String, ByRef DeviceId As Integer, ByRef objError As Data.Common.ErrorObj)
        Dim objOLEConnection As OleDbConnection

        Dim objOleDBCommand As New OleDb.OleDbCommand
        Try
            setupDB1(objOLEConnection)
            objOLEConnection.Open()
            objOleDBCommand.CommandText = ("select * from Devices where DeviceSName= ?")
            AddTextParameter(objOleDBCommand, DeviceName)
            objOleDBCommand.Connection = objOLEConnection
            ' The Connection is assigned before this call because RefineQueryForWeb is given that
            ' same connection along with the command text.
            objOleDBCommand.CommandText = RefineQueryForWeb(objOleDBCommand.CommandText, objOLEConnection)

            Dim objOleDBDataReader As OleDbDataReader = objOleDBCommand.ExecuteReader()
            If objOleDBDataReader.Read Then
                ' The id is converted to String and then implicitly back to Integer when it is
                ' assigned to DeviceId.
                DeviceId = CType(objOleDBDataReader("DeviceId"), String)
            End If
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            objOleDBCommand.Dispose()
            If Not objOLEConnection.State = ConnectionState.Closed Then objOLEConnection.Close()
            objOLEConnection.Dispose()
        End Try
    End Sub

#End Region

    'AddDeviceConnectivityStatus
    Public Shared Sub AddDeviceConnectivityStatus(ByVal StatusDateTime As String, ByVal DeviceId As String, ByRef Status As String, ByVal ConnectedFrom As String, ByRef objError As Data.Common.ErrorObj)

        ' Writes one connectivity status row. StatusDateTime is embedded as a literal, while
        ' DeviceId, Status and ConnectedFrom are bound in that order. As in GetDeviceDetailsById,
        ' the Catch assumes the caller has passed an existing ErrorObj.
        Try

            setupDB()
            Dim objOleDBCommand As New OleDbCommand
            objOleDBCommand.CommandText = ("Insert into DeviceConnectivityLogs(StatusDateTime,DeviceId,Status,ConnectedFrom) Values('" & StatusDateTime & "',?,?,?)")
            AddTextParameter(objOleDBCommand, DeviceId)
            AddTextParameter(objOleDBCommand, Status)
            AddTextParameter(objOleDBCommand, ConnectedFrom)
            Dim objOleDBDataReader As OleDbDataReader = MyExecuteReader(objOleDBCommand)
            If objOleDBDataReader.Read Then
                DeviceId = CType(objOleDBDataReader("DeviceId"), String)
            End If
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(True)
        End Try
    End Sub

    'getFpAndFaceServerCount
    Public Shared Sub getFpAndFaceServerCount(ByVal EmployeeCodeInDevice As String, ByRef FpCount As String, ByRef FaceCount As String, ByRef objError As Data.Common.ErrorObj)

        Dim objOleDBCommand As New OleDbCommand
        Try
            setupDB()
            ' Correlated subqueries count an employee's Fingerprint and Face rows. Because the
            ' query joins through EmployeesBio, an employee with no bio rows returns nothing, and
            ' FpCount and FaceCount keep their incoming values. Every joined row repeats the same
            ' counts, so reading the first row is enough.
            objOleDBCommand = New OleDbCommand(" SELECT top 9999999  EmployeesBio.EmployeeId,(Select Count(1) from EmployeesBio where EmployeesBio.EmployeeId=Employees.EmployeeId and BioType='Fingerprint') AS FPCount, (Select Count(1) from EmployeesBio where EmployeesBio.EmployeeId=Employees.EmployeeId and BioType='Face') AS FaceCount FROM EmployeesBio INNER JOIN Employees ON EmployeesBio.EmployeeId = Employees.EmployeeId where Employees.EmployeeCodeInDevice=? and RecordStatus=1")
            ' The Oracle provider gets the same query without TOP, because that syntax is not
            ' accepted there.
            If DatabaseConnection.objOLEConnection.Provider = "OraOLEDB.Oracle" Then
                objOleDBCommand = New OleDbCommand(" SELECT  EmployeesBio.EmployeeId,(Select Count(1) from EmployeesBio where EmployeesBio.EmployeeId=Employees.EmployeeId and BioType='Fingerprint') AS FPCount, (Select Count(1) from EmployeesBio where EmployeesBio.EmployeeId=Employees.EmployeeId and BioType='Face') AS FaceCount FROM EmployeesBio INNER JOIN Employees ON EmployeesBio.EmployeeId = Employees.EmployeeId where Employees.EmployeeCodeInDevice=? and RecordStatus=1")
            End If
            AddTextParameter(objOleDBCommand, EmployeeCodeInDevice)
            Dim objOleDBDataReader As OleDbDataReader = MyExecuteReader(objOleDBCommand)
            If objOleDBDataReader.Read Then
                FpCount = CType(objOleDBDataReader("FPCount"), String)
                FaceCount = CType(objOleDBDataReader("FaceCount"), String)
            End If
        Catch ex As Exception
            objError = New Data.Common.ErrorObj
            objError.Message = ex.Message
        Finally
            ' Closes and disposes the shared connection directly, as GetLastLogDownloadDate does.
            objOleDBCommand.Dispose()
            If Not objOLEConnection.State = ConnectionState.Closed Then objOLEConnection.Close()
            objOLEConnection.Dispose()
        End Try
    End Sub


    'SaveEmployeeBio
    Public Shared Sub SaveEmployeeBio(ByVal EmployeeId As Integer, ByVal Password As String, ByVal Card As String, ByVal Group As Integer, ByVal arrFP As ArrayList, ByVal Face As String, ByVal BioVer As String, ByRef objErrorObj As Data.Common.ErrorObj, Optional ByVal FromSensorId As Integer = -1)
        ' Stores device credentials and biometric templates for one employee. A password or card
        ' value of "" or "0" is skipped, and so is a group of 0. arrFP must not be Nothing,
        ' because its Count is read unconditionally.
        Try
            setupDB()
            If Not Password = "" And Not Password = "0" Then
                Dim objOleDBCommand As New OleDbCommand("Update Employees set EmployeeDevicePassword=? where EmployeeId=" & EmployeeId)
                AddTextParameter(objOleDBCommand, Password)
                MyExecuteNonQuery(objOleDBCommand)
            End If
            If Not Card = "" And Not Card = "0" Then
                Dim objOleDBCommand As New OleDbCommand("Update Employees set EmployeeRFIDNumber=? where EmployeeId=" & EmployeeId)
                AddTextParameter(objOleDBCommand, Card)
                MyExecuteNonQuery(objOleDBCommand)
            End If
            If Not Group = 0 Then
                ' The group number is written into the text as a quoted literal rather than bound
                ' as a parameter.
                Dim objOleDBCommand As New OleDbCommand("Update Employees set EmployeeDeviceGroup='" & Group & "' where EmployeeId=" & EmployeeId)
                MyExecuteNonQuery(objOleDBCommand)
            End If

            If arrFP.Count > 0 Then
                Dim i As Integer = 0
                ' With FromSensorId at -1, template i is stored under BioId i, so three templates
                ' become BioIds 0, 1 and 2. With a sensor id such as 5, only arrFP(0) is stored as
                ' BioId 5, and the loop exits after one pass.
                Dim BioId As Integer = FromSensorId
                Do Until i >= arrFP.Count
                    If FromSensorId = -1 Then BioId = i
                    ' Deleting the row with the same employee, version and BioId before inserting
                    ' means a re-save replaces that slot instead of adding a second copy.
                    Dim objOleDBCommand2 As New OleDbCommand("Delete from EmployeesBio where EmployeeId=" & EmployeeId & " and BioType='Fingerprint' and BioVersion=? and BioId=" & BioId)
                    AddTextParameter(objOleDBCommand2, BioVer)
                    MyExecuteNonQuery(objOleDBCommand2)
                    Dim objOleDBCommand1 As New OleDbCommand("Insert into EmployeesBio(EmployeeId,BioType,BioVersion,BioId,Bio) values(" & EmployeeId & ",'Fingerprint',?," & BioId & ",?)")
                    AddTextParameter(objOleDBCommand1, BioVer)
                    AddTextParameter(objOleDBCommand1, arrFP(i))
                    MyExecuteNonQuery(objOleDBCommand1)
                    i += 1
                    If Not FromSensorId = -1 Then Exit Do
                Loop
            End If

            If Not Face = "" Then
                ' Every Face row of this version is removed first, so the employee ends up with a
                ' single Face template stored at BioId 0.
                Dim objOleDBCommand As New OleDbCommand("Delete  from EmployeesBio where EmployeeId=" & EmployeeId & " and BioType='Face' and BioVersion=?")
                AddTextParameter(objOleDBCommand, BioVer)
                MyExecuteNonQuery(objOleDBCommand)
                Dim objOleDBCommand1 As New OleDbCommand("Insert into EmployeesBio(EmployeeId,BioType,BioVersion,BioId,Bio) values(" & EmployeeId & ",'Face',?,0,?)")
                AddTextParameter(objOleDBCommand1, BioVer)
                AddTextParameter(objOleDBCommand1, Face)
                MyExecuteNonQuery(objOleDBCommand1)
            End If
        Catch ex As Exception
            ' Only the message is set, so the caller must pass an existing ErrorObj. Statements
            ' that ran before the failure are not rolled back here.
            objErrorObj.Message = ex.Message
        Finally
            UnloadDB(True)
        End Try
    End Sub

End Class
