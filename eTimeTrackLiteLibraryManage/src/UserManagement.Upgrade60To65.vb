' Migrates an existing attendance database one schema release at a time, from the stamp
' 'eTimeTrackLite 6.0' up to 'eTimeTrackLite 6.5', through five shared steps on UserManagement.
' Each step calls setupDB and reads the Version column of MasterSettings. It acts only when that
' stamp equals exactly the release it upgrades from; it then issues dialect-specific DDL chosen by
' DBTypeCode, back-fills the new columns with shared statements, and writes the next stamp last.
' Because each guard matches only the previous step's stamp, the steps must run in ascending
' order: running all five in sequence walks a 6.0 database to 6.5, while a step called out of
' order does nothing. All statements go through the MyExecuteReader and MyExecuteNonQuery helpers.
#Region "Imports"
Imports System
Imports System.Data
Imports System.Web.HttpServerUtility
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Web.Mail
Imports System.Management
Imports eTimeTrackLite.DataAccessObjects
Imports System.Data.Odbc
#End Region
#Region "UserManagement"
Partial Public Class UserManagement : Inherits DatabaseConnection
#Region "UpdateVersion"

    ''' <summary>
    ''' Upgrades 6.0 to 6.1. It adds the parallel attendance-export settings table with one seeded
    ''' row, the two access-card tables, an AccessCardId column on VisitorLogs and a ninth
    ''' data-field/format pair on LogRecordFormat. It then rewrites each category's WhichSaturday
    ''' label into a comma-terminated list of week ordinals.
    ''' </summary>
    Public Shared Sub UPdateVersion60to61()
        ' Each step calls setupDB itself before its first query, so a step can be invoked on its
        ' own.
        setupDB()
        Dim versionReader As OleDbDataReader
        Dim tempcmd As New OleDbCommand()
        Dim tempVersion As String = ""
        tempcmd.CommandText = "select Version from MasterSettings"
        versionReader = MyExecuteReader(tempcmd)

        ' Only the first MasterSettings row is read. If the table has no rows, tempVersion keeps
        ' its initial value, which matches no stamp, so the step makes no changes.
        If versionReader.Read() Then
            tempVersion = versionReader("Version")
        End If
        ' The reader is closed before tempcmd is given new CommandText, so no reader stays open
        ' while the schema statements run.
        versionReader.Close()
        ' Exact string match: a database already at 6.1 or later, or carrying any other stamp
        ' text, skips the whole step.
        If tempVersion = "eTimeTrackLite 6.0" Then

            ' DBTypeCode picks the SQL dialect. '123' uses Oracle syntax (VARCHAR2, NUMBER,
            ' triggers selecting from dual), '789' uses SQL Server syntax (NVARCHAR, identity),
            ' and '319' uses Access syntax (Text, AUTOINCREMENT). For a code outside these three,
            ' no DDL runs here, but the shared statements after End Select still run.
            Select Case DBTypeCode
                Case "123"
                    ' Every mapping column is 255-character text; only the parallel-download flag
                    ' and the three reserved-field switches are numeric.
                    tempcmd.CommandText = "CREATE TABLE PARALLELATTLOGEXPORTDETAILS(" & _
                                            "ISPARALLELDATABASEDOWLOAD  NUMBER(10,0) ," & _
                                            " DATABASETYPE VARCHAR2(255) ," & _
                                            " SERVICE VARCHAR2(255) ," & _
                                            " PORT VARCHAR2(255) ," & _
                                            " SERVERNAME VARCHAR2(255) ," & _
                                            "DATABASENAME VARCHAR2(255) ," & _
                                            " DATABASEUSERNAME VARCHAR2(255) ," & _
                                            " DATABASEPASSWORD VARCHAR2(255) ," & _
                                            " TABLENAME VARCHAR2(255) ," & _
                                             "DBPATH VARCHAR2(255)," & _
                                            " ATTENDANCEDATE VARCHAR2(255) ," & _
                                            "ATTENDANCEDATEFORMAT VARCHAR2(255)," & _
                                            "EMPLOYEECODE VARCHAR2(255)," & _
                                            "COMPANY VARCHAR2(255)," & _
                                            "CATEGORY VARCHAR2(255)," & _
                                            "DEPARTMENT VARCHAR2(255)," & _
                                            "DESIGNATION VARCHAR2(255)," & _
                                            "EMPLOYEMENTTYPE VARCHAR2(255)," & _
                                            "INDATE VARCHAR2(255)," & _
                                            "INDATEFORMAT VARCHAR2(255)," & _
                                            "INTIME VARCHAR2(255)," & _
                                            "INTIMEFORMAT VARCHAR2(255)," & _
                                            "INDEVICE VARCHAR2(255)," & _
                                            "INLOCATION VARCHAR2(255)," & _
                                            "OUTDATE VARCHAR2(255)," & _
                                            "OUTDATEFORMAT VARCHAR2(255)," & _
                                            "OUTTIME VARCHAR2(255)," & _
                                            "OUTTIMEFORMAT VARCHAR2(255)," & _
                                            "OUTDEVICE VARCHAR2(255)," & _
                                            "OUTLOCATION VARCHAR2(255)," & _
                                            "STATUS VARCHAR2(255)," & _
                                            "STATUSCODE VARCHAR2(255)," & _
                                            "DURATION VARCHAR2(255)," & _
                                            "LATEBY VARCHAR2(255)," & _
                                            "EARLYBY VARCHAR2(255)," & _
                                            "OVERTIME VARCHAR2(255)," & _
                                            "ISONLEAVE VARCHAR2(255)," & _
                                            "LEAVETYPE VARCHAR2(255)," & _
                                            "ISONOD VARCHAR2(255)," & _
                                            "ODDURATION VARCHAR2(255)," & _
                                            "PUNCHRECORDS VARCHAR2(255)," & _
                                            "SHIFTNAME VARCHAR2(255)," & _
                                            "ISRESERVEDFIELD1 NUMBER(10,0) ," & _
                                            "ISRESERVEDFIELD2 NUMBER(10,0) ," & _
                                            "ISRESERVEDFIELD3 NUMBER(10,0)," & _
                                            " RESERVEDFIELD1 VARCHAR2(255) ," & _
                                            " RESERVEDFIELD1VALUE VARCHAR2(255) ," & _
                                            " RESERVEDFIELD2 VARCHAR2(255)," & _
                                            " RESERVEDFIELD2VALUE VARCHAR2(255)," & _
                                            "RESERVEDFIELD3 VARCHAR2(255)," & _
                                            " RESERVEDFIELD3VALUE VARCHAR2(255)" & _
                                            ") "
                    MyExecuteNonQuery(tempcmd)
                    ' The Oracle table declares no identity or primary key; ACCESSCARDID is filled
                    ' instead by the trigger created next.
                    tempcmd.CommandText = "CREATE TABLE ACCESSCARDS (" & _
                                         " ACCESSCARDID   NUMBER(10,0) NOT NULL ENABLE," & _
                                         " ACCESSCARDNUMBER VARCHAR2(255)," & _
                                         " ACCESSCARDNAME VARCHAR2(255)," & _
                                         " DESCRIPTION  VARCHAR2(500)" & _
                                         ")"
                    MyExecuteNonQuery(tempcmd)
                    ' Before each insert that leaves ACCESSCARDID null, the trigger assigns the
                    ' current maximum plus one. NVL turns an empty table's null maximum into 0, so
                    ' the first card gets 1; with existing ids 1, 2 and 5, the next gets 6. The
                    ' doubled quotes in the VB string become quoted identifiers in the SQL.
                    tempcmd.CommandText = "CREATE OR REPLACE TRIGGER  ""TGR_ACCESSCARDS""" & _
" BEFORE insert on ""ACCESSCARDS"" for each row " & _
" WHEN (new.ACCESSCARDID IS NULL) begin SELECT (SELECT NVL(MAX(ACCESSCARDID),0)+1 " & _
" FROM ACCESSCARDS) INTO :new.ACCESSCARDID FROM   dual; end;"
                    MyExecuteNonQuery(tempcmd)
                    ' Each row holds a card id, a device id, a from/to date range, begin and end
                    ' time strings and a time-zone index. No dialect declares a foreign key on
                    ' AccessCardId or DeviceId.
                    tempcmd.CommandText = "CREATE TABLE ACCESSCARDDEVICES (" & _
                                          " ACCESSCARDDEVICEID NUMBER(10,0) NOT NULL ENABLE,ACCESSCARDID NUMBER(10,0),DEVICEID NUMBER(10,0), " & _
                                          " FROMDATE DATE, TODATE DATE,BEGINTIME VARCHAR2(255),ENDTIME VARCHAR2(255),TIMEZONEINDEX NUMBER(10,0))"
                    MyExecuteNonQuery(tempcmd)
                    ' Same MAX+1 id scheme as TGR_ACCESSCARDS, applied to ACCESSCARDDEVICEID.
                    tempcmd.CommandText = "CREATE OR REPLACE TRIGGER  ""TGR_ACCESSCARDDEVICES""" & _
" BEFORE insert on ""ACCESSCARDDEVICES"" for each row " & _
" WHEN (new.ACCESSCARDDEVICEID IS NULL) begin SELECT (SELECT NVL(MAX(ACCESSCARDDEVICEID),0)+1 " & _
" FROM ACCESSCARDDEVICES) INTO :new.ACCESSCARDDEVICEID FROM   dual; end;"
                    MyExecuteNonQuery(tempcmd)
                    ' Existing VisitorLogs rows get null in the new column; the shared update
                    ' after the Select sets it to 0 on every dialect.
                    tempcmd.CommandText = "ALTER TABLE VISITORLOGS ADD ( ACCESSCARDID  NUMBER(10,0))"
                    MyExecuteNonQuery(tempcmd)
                    ' Oracle's ADD takes a parenthesised column list; the other branches add the
                    ' same pair without parentheses.
                    tempcmd.CommandText = "ALTER TABLE LOGRECORDFORMAT ADD ( DATAFIELD9  VARCHAR2(255) , FORMAT9 VARCHAR2(255) )"
                    MyExecuteNonQuery(tempcmd)
                ' SQL Server branch: identity(1,1) numbers rows from 1 in steps of 1, and named
                ' primary-key constraints take the place of the Oracle triggers.
                Case "789"
                    tempcmd.CommandText = "Create Table ParallelAttLogExportDetails(" & _
                                           "IsParallelDatabaseDowload  INT ," & _
                                           " DatabaseType NVARCHAR(255) ," & _
                                           " Service NVARCHAR(255) ," & _
                                           " Port NVARCHAR(255) ," & _
                                           " ServerName NVARCHAR(255) ," & _
                                           "DatabaseName NVARCHAR(255) ," & _
                                           " DatabaseUserName NVARCHAR(255) ," & _
                                           " DatabasePassword NVARCHAR(255) ," & _
                                           " TableName NVARCHAR(255) ," & _
                                           "DBPath NVARCHAR(255)," & _
                                           " AttendanceDate NVARCHAR(255) ," & _
                                           "AttendanceDateFormat NVARCHAR(255) ," & _
                                           "EmployeeCode NVARCHAR(255) ,Company NVARCHAR(255) ,Category NVARCHAR(255) ,Department NVARCHAR(255) " & _
                                           ",Designation NVARCHAR(255) ,EmployementType NVARCHAR(255) ,InDate NVARCHAR(255) ,InDateFormat NVARCHAR(255) " & _
                                           ",InTime NVARCHAR(255) ,InTimeFormat NVARCHAR(255) ,InDevice NVARCHAR(255) ,InLocation NVARCHAR(255) ,OutDate NVARCHAR(255) " & _
                                           ",OutDateFormat NVARCHAR(255) ,OutTime NVARCHAR(255) ,OutTimeFormat NVARCHAR(255) ,OutDevice NVARCHAR(255) ,OutLocation NVARCHAR(255) " & _
                                           ",Status NVARCHAR(255) ,StatusCode NVARCHAR(255) ,Duration NVARCHAR(255) ,LateBy NVARCHAR(255) ,EarlyBy NVARCHAR(255) " & _
                                           ",OverTime NVARCHAR(255) ,IsOnLeave NVARCHAR(255) ,LeaveType NVARCHAR(255) ,IsOnOD NVARCHAR(255) ,ODDuration NVARCHAR(255) " & _
                                           ",PunchRecords NVARCHAR(255) ,ShiftName NVARCHAR(255) , IsReservedField1 INT ,IsReservedField2 INT " & _
                                           ",IsReservedField3 INT, ReservedField1 NVARCHAR(255) , ReservedField1Value NVARCHAR(255) , ReservedField2 NVARCHAR(255), ReservedField2Value NVARCHAR(255),ReservedField3 NVARCHAR(255), ReservedField3Value NVARCHAR(255))"
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "CREATE TABLE AccessCards (" & _
                                         " AccessCardId   Int identity(1,1)," & _
                                         " AccessCardNumber nvarchar(255)," & _
                                         " AccessCardName nvarchar(255)," & _
                                         " Description  nvarchar(500)," & _
                                         "CONSTRAINT AccessCards_PK PRIMARY KEY (AccessCardId))"
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "CREATE TABLE AccessCardDevices ( AccessCardDeviceId Int identity(1,1),AccessCardId Int,DeviceId Int, " & _
                                          " FromDate DateTime, Todate DateTime,BeginTime nvarchar(255),EndTime nvarchar(255),TimeZoneIndex Int,CONSTRAINT AccessCardDevices_PK PRIMARY KEY (AccessCardDeviceId))"
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "ALTER TABLE VisitorLogs ADD   AccessCardId int "
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "ALTER TABLE LogRecordFormat ADD   DataField9 nvarchar(255) ,Format9 nvarchar(255)"
                    MyExecuteNonQuery(tempcmd)
                ' Access branch: AUTOINCREMENT primary keys take the place of the triggers, and
                ' AccessCards.Description is limited to 255 characters here, against 500 in the
                ' other two dialects.
                Case "319"
                    tempcmd.CommandText = "Create Table ParallelAttLogExportDetails(IsParallelDatabaseDowload  Number ," & _
                                          " DatabaseType Text (255) , Service Text (255) , Port Text (255) , ServerName Text (255) ,DatabaseName Text (255) " & _
                                          ", DatabaseUserName Text (255) , DatabasePassword Text (255) , TableName Text (255) ,DBPath Text (255) , AttendanceDate Text (255) " & _
                                          ",AttendanceDateFormat Text (255) ,EmployeeCode Text (255) ,Company Text (255) ,Category Text (255) ,Department Text (255) " & _
                                          ",Designation Text (255) ,EmployementType Text (255) ,InDate Text (255) ,InDateFormat Text (255) ,InTime Text (255) " & _
                                          ",InTimeFormat Text (255) ,InDevice Text (255) ,InLocation Text (255) ,OutDate Text (255) ,OutDateFormat Text (255) " & _
                                          ",OutTime Text (255) ,OutTimeFormat Text (255) ,OutDevice Text (255) ,OutLocation Text (255) ,Status Text (255) " & _
                                          " ,StatusCode Text (255) ,Duration Text (255) ,LateBy Text (255) ,EarlyBy Text (255) ,OverTime Text (255) " & _
                                          ",IsOnLeave Text (255) ,LeaveType Text (255) ,IsOnOD Text (255) ,ODDuration Text (255) ,PunchRecords Text (255) " & _
                                          ",ShiftName Text (255) ,IsReservedField1 Number ,IsReservedField2 Number ,IsReservedField3 Number, ReservedField1 Text (255)" & _
                                          " , ReservedField1Value Text(255) , ReservedField2 Text(255), ReservedField2Value Text(255)" & _
                                          ",ReservedField3 Text(255), ReservedField3Value Text(255))  "
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "CREATE TABLE AccessCards (" & _
                                          " AccessCardId   AUTOINCREMENT Not Null Primary key," & _
                                          " AccessCardNumber Text (255)," & _
                                          " AccessCardName Text (255)," & _
                                          " Description  Text (255))"
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "CREATE TABLE AccessCardDevices (" & _
                                         " AccessCardDeviceId   AUTOINCREMENT Not Null Primary key,AccessCardId Number,DeviceId Number, " & _
                                         " FromDate DateTime, Todate DateTime,BeginTime Text (255),EndTime Text (255),TimeZoneIndex Number)"
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "ALTER TABLE VisitorLogs ADD   AccessCardId int "
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "ALTER TABLE LogRecordFormat ADD  Column DataField9 text(255) ,Format9 text(255)"
                    MyExecuteNonQuery(tempcmd)
            End Select
            ' Seeds the new settings table's row: parallel download off ('0'), database type
            ' 'Oracle', service 'XE', port '1521', server 'Localhost', reserved switches '0', and
            ' a single space in every other text column. The numeric columns receive quoted '0'
            ' literals, which the database converts to numbers.
            tempcmd.CommandText = "Insert Into ParallelAttLogExportDetails(IsParallelDatabaseDowload,DatabaseType,Service,Port," & _
                                   "ServerName,DatabaseName,DatabaseUserName,DatabasePassword," & _
                                   "TableName,DBPath,AttendanceDate,AttendanceDateFormat,EmployeeCode,Company,Category,Department" & _
                                   ",Designation,EmployementType,InDate,InDateFormat,InTime,InTimeFormat" & _
                                   ",InDevice,InLocation,OutDate,OutDateFormat,OutTime,OutTimeFormat" & _
                                   ",OutDevice,OutLocation,Status,StatusCode,Duration,LateBy" & _
                                   ",EarlyBy,OverTime,IsOnLeave,LeaveType,IsOnOD,ODDuration,PunchRecords,ShiftName,IsReservedField1,IsReservedField2" & _
                                   ",IsReservedField3,ReservedField1,ReservedField1Value,ReservedField2,ReservedField2Value,ReservedField3,ReservedField3Value)" & _
                                   " values('0','Oracle','XE','1521','Localhost',' ',' ',' ',' ',' '" & _
                                   ",' ',' ',' ',' ',' ',' ',' ',' ',' ',' ',' '" & _
                                   ",' ',' ',' ',' ',' ',' ',' ',' ',' ',' '" & _
                                   ",' ',' ',' ',' ',' ',' ',' ',' ',' ',' ',' '" & _
                                   ",'0','0'" & _
                                   ",'0',' ',' ',' ',' ',' ',' ')"
            MyExecuteNonQuery(tempcmd)
            ' No WHERE clause, so every existing visitor-log row gets 0 in the column just added.
            tempcmd.CommandText = "Update  VisitorLogs set AccessCardId='0'"
            MyExecuteNonQuery(tempcmd)


            ' Walks every category with its own command and reader, issuing at most one update per
            ' row while that reader stays open.
            Dim tempcmdWeek As New OleDbCommand
            tempcmdWeek.CommandText = "select CategoryId,WhichSaturday from Categories"
            Dim resWhichSaturday As String = ""
            Dim resCategoryId As Integer = 0
            Dim resultcmdWeek As OleDbDataReader
            resultcmdWeek = MyExecuteReader(tempcmdWeek)
            While resultcmdWeek.Read
                ' Both values are converted implicitly from the reader's Object fields; CategoryId
                ' is then concatenated straight into the update text.
                resWhichSaturday = resultcmdWeek("WhichSaturday")
                resCategoryId = resultcmdWeek("CategoryId")
                Dim categoryUpdateCmd As New OleDbCommand
                ' Maps each label to a list that always ends with a comma. 'Every' gives
                ' '1,2,3,4,5,', 'Alt(2,4)' gives '2,4,' and 'Alt(1,3,5)' gives '1,3,5,'; '1st'
                ' through '5th' give a single ordinal, such as '3,' for '3rd'. A label matching
                ' none of these, including one already in list form, is left as it is.
                If resWhichSaturday = "Every" Then
                    categoryUpdateCmd.CommandText = "Update Categories  set WhichSaturday='1,2,3,4,5,' where CategoryId=" & resCategoryId
                    MyExecuteNonQuery(categoryUpdateCmd)
                ElseIf resWhichSaturday = "Alt(2,4)" Then
                    categoryUpdateCmd.CommandText = "Update Categories  set WhichSaturday='2,4,' where CategoryId=" & resCategoryId
                    MyExecuteNonQuery(categoryUpdateCmd)
                ElseIf resWhichSaturday = "Alt(1,3,5)" Then
                    categoryUpdateCmd.CommandText = "Update Categories  set WhichSaturday='1,3,5,' where CategoryId=" & resCategoryId
                    MyExecuteNonQuery(categoryUpdateCmd)
                ElseIf resWhichSaturday = "1st" Then
                    categoryUpdateCmd.CommandText = "Update Categories  set WhichSaturday='1,' where CategoryId=" & resCategoryId
                    MyExecuteNonQuery(categoryUpdateCmd)
                ElseIf resWhichSaturday = "2nd" Then
                    categoryUpdateCmd.CommandText = "Update Categories  set WhichSaturday='2,' where CategoryId=" & resCategoryId
                    MyExecuteNonQuery(categoryUpdateCmd)
                ElseIf resWhichSaturday = "3rd" Then
                    categoryUpdateCmd.CommandText = "Update Categories  set WhichSaturday='3,' where CategoryId=" & resCategoryId
                    MyExecuteNonQuery(categoryUpdateCmd)
                ElseIf resWhichSaturday = "4th" Then
                    categoryUpdateCmd.CommandText = "Update Categories  set WhichSaturday='4,' where CategoryId=" & resCategoryId
                    MyExecuteNonQuery(categoryUpdateCmd)
                ElseIf resWhichSaturday = "5th" Then
                    categoryUpdateCmd.CommandText = "Update Categories  set WhichSaturday='5,' where CategoryId=" & resCategoryId
                    MyExecuteNonQuery(categoryUpdateCmd)
                End If
                ' A new command is created for every row, so each is disposed at the end of its
                ' iteration, whether or not an update was issued.
                categoryUpdateCmd.Dispose()
            End While
            ' Closed only after the loop, once every category has been visited.
            resultcmdWeek.Close()
            ' The stamp is written last, after all of this step's schema and data statements have
            ' been issued, so the 6.1-to-6.2 guard can only match after them.
            tempcmd.CommandText = "Update  MasterSettings set Version='eTimeTrackLite 6.1'"
            MyExecuteNonQuery(tempcmd)
        End If
    End Sub
    ''' <summary>
    ''' Upgrades 6.1 to 6.2 by adding a 50-character LastModifiedBy column to Employees,
    ''' EmployeeShift, LeaveEntries and SpecialEntries, then clearing it on every existing row.
    ''' </summary>
    Public Shared Sub UPdateVersion61to62()
        setupDB()
        Dim versionReader As OleDbDataReader
        Dim tempcmd As New OleDbCommand()
        Dim tempVersion As String = ""
        tempcmd.CommandText = "select Version from MasterSettings"
        versionReader = MyExecuteReader(tempcmd)

        If versionReader.Read() Then
            tempVersion = versionReader("Version")
        End If
        versionReader.Close()
        ' Runs only on a database stamped exactly 6.1, that is, one that UPdateVersion60to61 has
        ' already stamped.
        If tempVersion = "eTimeTrackLite 6.1" Then
            Select Case DBTypeCode
                Case "123"
                    tempcmd.CommandText = "ALTER TABLE EMPLOYEES ADD ( LASTMODIFIEDBY  VARCHAR2(50))"
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "ALTER TABLE EMPLOYEESHIFT ADD ( LASTMODIFIEDBY  VARCHAR2(50))"
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "ALTER TABLE LEAVEENTRIES ADD ( LASTMODIFIEDBY  VARCHAR2(50))"
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "ALTER TABLE SPECIALENTRIES ADD ( LASTMODIFIEDBY  VARCHAR2(50))"
                    MyExecuteNonQuery(tempcmd)
                Case "789"
                    tempcmd.CommandText = "ALTER TABLE Employees ADD   LastModifiedBy nvarchar(50) "
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "ALTER TABLE EmployeeShift ADD   LastModifiedBy nvarchar(50) "
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "ALTER TABLE LeaveEntries ADD   LastModifiedBy nvarchar(50) "
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "ALTER TABLE SpecialEntries ADD   LastModifiedBy nvarchar(50) "
                    MyExecuteNonQuery(tempcmd)
                Case "319"
                    tempcmd.CommandText = "ALTER TABLE Employees ADD LastModifiedBy text(50) "
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "ALTER TABLE EmployeeShift ADD LastModifiedBy text(50) "
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "ALTER TABLE LeaveEntries ADD LastModifiedBy text(50) "
                    MyExecuteNonQuery(tempcmd)
                    tempcmd.CommandText = "ALTER TABLE SpecialEntries ADD  LastModifiedBy text(50) "
                    MyExecuteNonQuery(tempcmd)
            End Select
            ' These four updates run for every dialect and, having no WHERE clause, touch all
            ' rows. Oracle stores an empty string literal as NULL, so on the '123' branch the
            ' column ends up null.
            tempcmd.CommandText = "Update  Employees set LastModifiedBy=''"
            MyExecuteNonQuery(tempcmd)
            tempcmd.CommandText = "Update  EmployeeShift set LastModifiedBy=''"
            MyExecuteNonQuery(tempcmd)
            tempcmd.CommandText = "Update  LeaveEntries set LastModifiedBy=''"
            MyExecuteNonQuery(tempcmd)
            tempcmd.CommandText = "Update  SpecialEntries set LastModifiedBy=''"
            MyExecuteNonQuery(tempcmd)
            tempcmd.CommandText = "Update  MasterSettings set Version='eTimeTrackLite 6.2'"
            MyExecuteNonQuery(tempcmd)
        End If
    End Sub
    ''' <summary>
    ''' Upgrades 6.2 to 6.3 by creating DeviceErrorMessages, keyed by an auto-assigned id and
    ''' holding serial number, error message and log-stream text. No existing data is touched.
    ''' </summary>
    Public Shared Sub UPdateVersion62to63()
        setupDB()
        Dim versionReader As OleDbDataReader
        Dim tempcmd As New OleDbCommand()
        Dim tempVersion As String = ""
        tempcmd.CommandText = "select Version from MasterSettings"
        versionReader = MyExecuteReader(tempcmd)

        If versionReader.Read() Then
            tempVersion = versionReader("Version")
        End If
        versionReader.Close()
        If tempVersion = "eTimeTrackLite 6.2" Then
            Select Case DBTypeCode
                Case "123"
                    ' The Oracle table has no CreatedDate column, unlike the other two dialects.
                    ' It allows 3000 characters of log stream, against 4000 on SQL Server and 255
                    ' on Access.
                    tempcmd.CommandText = "CREATE TABLE DEVICEERRORMESSAGES ( DEVICEERRORMESSAGEID   NUMBER(10,0) NOT NULL ENABLE, SERIALNUMBER VARCHAR2(255), ERRORMESSAGE VARCHAR2(255), LOGSTREAM  VARCHAR2(3000))"
                    MyExecuteNonQuery(tempcmd)
                    ' Same MAX+1 trigger pattern as the access-card tables, so the first stored
                    ' message gets id 1.
                    tempcmd.CommandText = "CREATE OR REPLACE TRIGGER  ""TGR_DEVICEERRORMESSAGES"" BEFORE insert on ""DEVICEERRORMESSAGES"" for each row  WHEN (new.DEVICEERRORMESSAGEID IS NULL) begin SELECT (SELECT NVL(MAX(DEVICEERRORMESSAGEID),0)+1  FROM DEVICEERRORMESSAGES) INTO :new.DEVICEERRORMESSAGEID FROM   dual; end;"
                    MyExecuteNonQuery(tempcmd)
                Case "789"
                    tempcmd.CommandText = "CREATE TABLE DeviceErrorMessages ( DeviceErrorMessageId   Int identity(1,1), SerialNumber nvarchar(50), ErrorMessage nvarchar(500), LogStream  nvarchar(4000), CreatedDate  nvarchar(50) CONSTRAINT DeviceErrorMessages_PK PRIMARY KEY (DeviceErrorMessageId))"
                    MyExecuteNonQuery(tempcmd)
                Case "319"
                    tempcmd.CommandText = "CREATE TABLE DeviceErrorMessages ( DeviceErrorMessageId   AUTOINCREMENT Not Null Primary key, SerialNumber Text (255), ErrorMessage Text (255), LogStream  Text (255), CreatedDate  Text (255))"
                    MyExecuteNonQuery(tempcmd)
            End Select
            tempcmd.CommandText = "Update  MasterSettings set Version='eTimeTrackLite 6.3'"
            MyExecuteNonQuery(tempcmd)
        End If
    End Sub
    ''' <summary>
    ''' Upgrades 6.3 to 6.4 by adding to Categories two half-day switches, one for late coming and
    ''' one for early going, plus two minute-threshold text columns, then zeroing all four on every
    ''' category.
    ''' </summary>
    Public Shared Sub UPdateVersion63to64()
        setupDB()
        Dim versionReader As OleDbDataReader
        Dim tempcmd As New OleDbCommand()
        Dim tempVersion As String = ""
        tempcmd.CommandText = "select Version from MasterSettings"
        versionReader = MyExecuteReader(tempcmd)

        If versionReader.Read() Then
            tempVersion = versionReader("Version")
        End If
        versionReader.Close()
        If tempVersion = "eTimeTrackLite 6.3" Then
            Select Case DBTypeCode
                Case "123"
                    tempcmd.CommandText = "ALTER TABLE CATEGORIES ADD ( MARKHALFDAYFORLATE NUMBER(10,0) ,MARKHALFDAYFOREARLYGOING NUMBER(10,0) ,HALFDAYLATEBYMINS VARCHAR2(255) ,HALFDAYEARLYGOINGMINS VARCHAR2(255))"
                    MyExecuteNonQuery(tempcmd)
                Case "789"
                    tempcmd.CommandText = "ALTER TABLE Categories ADD MarkHalfDayForLate int NULL,MarkHalfdayForEarlyGoing int NULL,HalfDayLateByMins nvarchar(255) NULL,HalfDayEarlyGoingMins nvarchar(255) NULL"
                    MyExecuteNonQuery(tempcmd)
                Case "319"
                    ' Access uses YesNo switches and 25-character thresholds; the other dialects
                    ' store the switches as integers and the thresholds as 255-character text.
                    tempcmd.CommandText = "ALTER TABLE Categories ADD MarkHalfDayForLate YesNo,MarkHalfdayForEarlyGoing YesNo,HalfDayLateByMins Text(25),HalfDayEarlyGoingMins Text(25)"
                    MyExecuteNonQuery(tempcmd)
            End Select
            ' Back-fills every category, setting the switches to 0 (No on Access's YesNo) and the
            ' thresholds to the text '0'. A code outside the three listed leaves the new columns
            ' null.
            Select Case DBTypeCode
                Case "123"
                    tempcmd.CommandText = "Update CATEGORIES SET " & _
                                          "MARKHALFDAYFORLATE = 0 ,MARKHALFDAYFOREARLYGOING = 0 ,HALFDAYLATEBYMINS = '0' ,HALFDAYEARLYGOINGMINS = '0' "
                    MyExecuteNonQuery(tempcmd)
                    
                Case "789"
                    tempcmd.CommandText = "Update Categories set MarkHalfDayForLate=0,MarkHalfdayForEarlyGoing = 0,HalfDayLateByMins = '0',HalfDayEarlyGoingMins = '0'"
                    MyExecuteNonQuery(tempcmd)
                   
                Case "319"
                    tempcmd.CommandText = "Update Categories set MarkHalfDayForLate=0,MarkHalfdayForEarlyGoing = 0,HalfDayLateByMins = '0',HalfDayEarlyGoingMins = '0'"
                    MyExecuteNonQuery(tempcmd)
                   
            End Select

            tempcmd.CommandText = "Update  MasterSettings set Version='eTimeTrackLite 6.4'"
            MyExecuteNonQuery(tempcmd)
        End If
    End Sub
    ''' <summary>
    ''' Upgrades 6.4 to 6.5 by adding a subject column and a body column to MasterSettings for the
    ''' half-day late/early memo, then seeding both with default English text.
    ''' </summary>
    Public Shared Sub UPdateVersion64to65()
        setupDB()
        Dim versionReader As OleDbDataReader
        Dim tempcmd As New OleDbCommand()
        Dim tempVersion As String = ""
        tempcmd.CommandText = "select Version from MasterSettings"
        versionReader = MyExecuteReader(tempcmd)

        If versionReader.Read() Then
            tempVersion = versionReader("Version")
        End If
        versionReader.Close()
        ' Guard on 6.4: on a database still at 6.3, this step does nothing until
        ' UPdateVersion63to64 has run.
        If tempVersion = "eTimeTrackLite 6.4" Then
            Select Case DBTypeCode
                Case "123"
                    ' Long-text columns: 4000 characters on Oracle and SQL Server, memo on Access.
                    tempcmd.CommandText = "ALTER TABLE MASTERSETTINGS ADD (MEMOHALFDAYFORLATEEARLYSUBJECT VARCHAR2(4000) ,MEMOHALFDAYFORLATEEARLYTEXT VARCHAR2(4000))"
                    MyExecuteNonQuery(tempcmd)
                Case "789"
                    tempcmd.CommandText = "ALTER TABLE MasterSettings ADD MemoHalfDayForLateEarlySubject nvarchar(4000) NULL,MemoHalfDayForLateEarlyText nvarchar(4000) NULL"
                    MyExecuteNonQuery(tempcmd)
                Case "319"
                    tempcmd.CommandText = "ALTER TABLE MasterSettings ADD MemoHalfDayForLateEarlySubject memo,MemoHalfDayForLateEarlyText memo"
                    MyExecuteNonQuery(tempcmd)
            End Select
            ' No WHERE clause, so every MasterSettings row receives the default memo text, even
            ' though the version check above looked only at the first row.
            tempcmd.CommandText = "Update MASTERSETTINGS SET " & _
                                  "MEMOHALFDAYFORLATEEARLYSUBJECT = 'HALF DAY FOR LATE-COMING/EARLY-GOING NOTICE/MEMO.',MEMOHALFDAYFORLATEEARLYTEXT = 'It has been observed from the Attendance Record that you were late coming/early going unauthorisedly i.e. without permission on below said attendance date. Hence, we have marked you as Half day.' "
            MyExecuteNonQuery(tempcmd)

            ' Once the stamp reads 6.5, none of the five guards matches, so rerunning any step
            ' leaves the database unchanged.
            tempcmd.CommandText = "Update  MasterSettings set Version='eTimeTrackLite 6.5'"
            MyExecuteNonQuery(tempcmd)
        End If
    End Sub


#End Region
End Class
#End Region
