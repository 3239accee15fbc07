' Checks that the log-record format settings name the Direction field at most once, reads format
' and location settings from the database and from text files, infers a user's next punch
' direction from how many punches they made earlier that day, and saves the parallel-database
' export settings. The database methods follow one pattern: setupDB first, commands run through
' MyExecuteReader or MyExecuteNonQuery, and UnloadDB in a Finally block. Failures are not thrown
' to the caller but reported through an ErrorObj's Message, which stays empty on success. Fallback
' values stand in when a settings file cannot be read.
Imports eTimeTrackLiteLibrary.DataBse.PayRecords
Imports System.Data.OleDb
Imports System.Management
Imports System.Data.SqlClient
Imports eTimeTrackLiteLibrary.LogTime.Log
Imports eTimeTrackLiteLibrary.DataBse
Imports eTimeTrackLiteLibrary.Data.Common
Imports eTimeTrackLiteLibrary.Data.PayRecords
Imports eTimeTrackLiteLibrary.Data.LogTime
Imports eTimeTrackLiteLibrary.Data.Master
Imports eTimeTrackLiteLibrary.Data.Leave
Imports System.IO

Partial Public Class DeviceManagement
    Inherits DatabaseConnection
#Region "Misc functions"


    ''' <summary>
    ''' Counts how often each known field name appears among the seven format fields, but only the
    ''' Direction count decides the result. For example, Field_1 and Field_4 both "Direction" gives
    ''' a count of 2 and returns False. A count of 1 requires both the In and Out direction values.
    ''' A count of 0 returns True with no further checks. Names are matched as exact strings, so an
    ''' unknown or Nothing field name adds to no counter.
    ''' </summary>
    Public Shared Function ValidateForDistinctDataFieldName(ByVal objFormatSettings As FormatSettings, ByRef objErrorObj As ErrorObj) As Boolean
        Dim values As String()
        Dim i As Integer = 0
        Dim Direction As Integer = 0
        Dim PunchDateTime As Integer = 0
        Dim EmployeeCode As Integer = 0
        Dim DeviceId As Integer = 0
        Dim DeviceName As Integer = 0
        Dim TimeInMinutes As Integer = 0

        Dim Reserved As Integer = 0
        ' A fresh ErrorObj is assigned here, so the caller always gets an instance back, with an
        ' empty message when validation passes.
        objErrorObj = New ErrorObj
        values = New String() {objFormatSettings.Field_1_Name, objFormatSettings.Field_2_Name, objFormatSettings.Field_3_Name, objFormatSettings.Field_4_Name, objFormatSettings.Field_5_Name, objFormatSettings.Field_6_Name, objFormatSettings.Field_7_Name}
        While i < values.Length
            If CStr(values.GetValue(i)) = "Direction" Then Direction = Direction + 1
            If CStr(values.GetValue(i)) = "Punch DateTime" Then PunchDateTime = PunchDateTime + 1
            If CStr(values.GetValue(i)) = "Employee code" Then EmployeeCode = EmployeeCode + 1
            If CStr(values.GetValue(i)) = "Device Id" Then DeviceId = DeviceId + 1
            If CStr(values.GetValue(i)) = "Device Name" Then DeviceName = DeviceName + 1
            If CStr(values.GetValue(i)) = "Time In Minutes" Then TimeInMinutes = TimeInMinutes + 1
            If CStr(values.GetValue(i)) = "Reserved Field" Then Reserved = Reserved + 1
            i = i + 1
        End While
        ' Only a duplicated Direction field is rejected here. Repeats of the other names do not
        ' fail validation.
        If Direction > 1 Then
            objErrorObj.Message = "Please Select  distinct DIRECTION Data field."
            Return False
        ElseIf Direction = 1 Then
            ' Or evaluates both sides. In VB a Nothing string compares equal to "", so a missing
            ' value fails the check just like a blank one.
            If objFormatSettings.Out_Dir_txtbox_Value = "" Or objFormatSettings.In_Dir_txtbox_Value = "" Then
                objErrorObj.Message = "In Direction Field Vlaue or Out Direction field Value Cannot be Blank."
                Return False
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Reads one column of LogRecordFormat, chosen by the sequence number: "3" selects column
    ''' Format3. Only the first row is read. If there is no row, FieldValue is left as the caller
    ''' passed it, and a DBNull value becomes "".
    ''' </summary>
    Public Shared Sub GetFieldValueBySequenceNumber(ByVal SequenceNumber As String, ByRef FieldValue As String, ByRef objErrorObj As ErrorObj)
        Dim dr As OleDbDataReader
        objErrorObj = New ErrorObj
        setupDB()
        Dim oCmd As New OleDbCommand
        Try
            ' The sequence number is concatenated into the column name, so it is limited to
            ' digits. An empty string also passes, because All is True when there are no
            ' characters, and it yields the bare column name Format.
            If SequenceNumber Is Nothing OrElse Not SequenceNumber.All(AddressOf Char.IsDigit) Then
                objErrorObj.Message = "Invalid sequence number."
                ' Exit Sub inside the Try still runs the Finally block, so UnloadDB is called on
                ' this path too.
                Exit Sub
            End If
            oCmd = New OleDbCommand("select  Format" & SequenceNumber & " as FieldValue  from   LogRecordFormat ")
            dr = MyExecuteReader(oCmd)

            If dr.Read Then
                FieldValue = IIf(IsDBNull(dr.Item("FieldValue")) = True, "", dr.Item("FieldValue"))
            End If

        Catch ex As Exception
            objErrorObj.Message = ex.Message

        Finally
            UnloadDB()
        End Try

    End Sub
    ''' <summary>
    ''' Takes the log table name from the first line of TableName.txt in the application base
    ''' directory. If the file cannot be opened or read, the name falls back to LogRecords.
    ''' </summary>
    Public Shared Sub GetTableName(ByRef TableName As String)
        Try
            Using objstreamreader As System.IO.StreamReader = File.OpenText(System.AppDomain.CurrentDomain.BaseDirectory + "\TableName.txt")

                objstreamreader.BaseStream.Seek(0, SeekOrigin.Begin)
                TableName = objstreamreader.ReadLine()
            End Using

        Catch ex As Exception
            TableName = "LogRecords"
        End Try
        ' ReadLine returns Nothing for an empty file, and VB treats "" as equal to Nothing, so an
        ' empty or blank first line also falls back to LogRecords.
        If TableName = Nothing Then TableName = "LogRecords"
    End Sub
    ''' <summary>
    ''' Takes the database file name from the second line of MDBDatabaseSettings.txt. Any failure to
    ''' open or read the file gives DB_Downloader.mdb instead.
    ''' </summary>
    Public Shared Sub GetMDBFileLocation(ByRef FileName As String)
        Try
            Using objstreamreader As System.IO.StreamReader = File.OpenText(System.AppDomain.CurrentDomain.BaseDirectory + "MDBDatabaseSettings.txt")

                objstreamreader.BaseStream.Seek(0, SeekOrigin.Begin)

                ' The first line must convert to a Boolean for the read to reach the file name.
                ' Text that does not convert, such as "abc", raises an exception, and the Catch
                ' falls back to the default name.
                Dim MdbLocation As Boolean = objstreamreader.ReadLine()
                FileName = objstreamreader.ReadLine()
            End Using

        Catch ex As Exception
            FileName = "DB_Downloader.mdb"
        End Try
        ' A missing or empty second line also ends up as DB_Downloader.mdb, since "" compares
        ' equal to Nothing.
        If FileName = Nothing Then FileName = "DB_Downloader.mdb"
    End Sub
    ''' <summary>
    ''' Counts the user's punches from midnight of Logdate up to, but not including, Logdate itself,
    ''' and turns the count's parity into a direction. Zero earlier punches gives "out", and three
    ''' gives "in". The function returns "" only when the outer Try fails, in which case objError
    ''' must already be an instance, because it is written without being created here.
    ''' </summary>
    Public Shared Function GetLastDirection(ByVal Logdate As DateTime, ByVal UserId As String, ByRef objError As ErrorObj) As String
        GetLastDirection = ""
        Try
            setupDB()
            Dim TotCount As Integer = 0
            Dim oCmd As New OleDbCommand
            Dim dr As OleDbDataReader
            Dim tableName As String
            ' Access date literals use # delimiters. The upper bound is exclusive, so a punch
            ' stamped exactly at Logdate is not counted.
            oCmd.CommandText = "select Count(DeviceLogId) from  DeviceLogs where LogDate >= #" & Logdate.ToString("yyyy-MM-dd") & " 00:00# and LogDate < #" & Logdate.ToString("yyyy-MM-dd HH:mm:ss") & "# and UserId=?"
            ' This positional parameter stays attached to oCmd, so the monthly-table query below
            ' binds the same UserId to its ? without adding it again.
            oCmd.Parameters.AddWithValue("@UserId", UserId & "")
            dr = MyExecuteReader(oCmd)
            ' The monthly table is tried when DeviceLogs holds none of that day's earlier punches.
            If dr.Read = True AndAlso dr.Item(0) > 0 Then

                TotCount = dr.Item(0)
            Else
                Try

                    ' The monthly table name uses unpadded numbers: month 3 of a year gives
                    ' DeviceLogs_3_ followed by the year.
                    tableName = "DeviceLogs_" + Logdate.Month.ToString + "_" + Logdate.Year.ToString
                    ' The WHERE clause matches the DeviceLogs query, so both tables are counted
                    ' the same way.
                    oCmd.CommandText = "select Count(DeviceLogId) from  " & tableName & " where LogDate >= #" & Logdate.ToString("yyyy-MM-dd") & " 00:00# and LogDate < #" & Logdate.ToString("yyyy-MM-dd HH:mm:ss") & "# and UserId=?"
                    dr = MyExecuteReader(oCmd)
                    ' If the monthly table does not exist, or the query fails, the empty Catch
                    ' leaves TotCount at 0, which yields "out".
                    If dr.Read = True Then

                        TotCount = dr.Item(0)
                    End If

                Catch ex As Exception

                End Try
            End If

            ' An even count, including zero, is treated as the user having last punched out. An
            ' odd count is treated as the user having last punched in.
            If TotCount Mod 2 = 0 Then
                GetLastDirection = "out"
            Else
                GetLastDirection = "in"

            End If
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(True)
        End Try
    End Function

    ''' <summary>
    ''' Keeps ParallelDatabaseDetails as a single settings row: it inserts when the table is empty
    ''' and otherwise updates. If validation fails, its message is returned and the database is
    ''' never touched. objError must be an existing instance, because its Message is assigned
    ''' directly.
    ''' </summary>
    Public Shared Sub UpdateParallelDatabaseDetails(ByRef ObjParallelDatabaseDetails As ParallelDatabaseDetails, ByRef objError As ErrorObj)

        Try
            objError.Message = ValidateParallelDatabaseDetails(ObjParallelDatabaseDetails)
            ' ValidateParallelDatabaseDetails signals success with an empty string, and any
            ' non-empty text is passed back to the caller as the error.
            If objError.Message <> "" Then Exit Sub

            setupDB()
            Dim oCmdSelect As OleDb.OleDbCommand
            Dim dr As System.Data.OleDb.OleDbDataReader

            oCmdSelect = New OleDbCommand("select count(*) from ParallelDatabaseDetails")
            dr = MyExecuteReader(oCmdSelect)

            If dr.Read Then
                ' The count text is compared with the number 0 through VB's implicit conversion,
                ' so "0" selects the insert branch.
                If dr.Item(0).ToString = 0 Then
                    Dim oCmdInsert As OleDb.OleDbCommand
                    ' OleDb binds ? placeholders by position, not by name. The three Is flags are
                    ' written into the SQL as literal text rather than as placeholders, so they
                    ' take no position. The 23 AddWithValue calls below must follow the order of
                    ' the ? marks in this statement.
                    oCmdInsert = New OleDbCommand("Insert Into ParallelDatabaseDetails(DatabaseName,DatabasePassword,DatabaseType,DatabaseUserName,Direction,EmployeeCode,IsReservedField1,IsReservedField2,LogDate,Port,ReservedField1,ReservedField1Value,ReservedField2,ReservedField2Value,Service,ServerName,TableName,WorkCode,IsParallelDatabaseDowload,LogTime,LogDateTime,LogTimeFormat,LogDateTimeFormat,LogDateFormat,InValue,OutValue) values(?,?,?,?,?,?," & ObjParallelDatabaseDetails.IsReservedField1 & "," & ObjParallelDatabaseDetails.IsReservedField2 & ",?,?,?,?,?,?,?,?,?,?," & ObjParallelDatabaseDetails.IsParallelDatabaseDowload & ",?,?,?,?,?,?,?)")
                    With oCmdInsert.Parameters
                        ' Appending "" turns any Nothing property into an empty string, so no
                        ' parameter is ever passed as null.
                        .AddWithValue("@DatabaseName", ObjParallelDatabaseDetails.DatabaseName & "")
                        .AddWithValue("@DatabasePassword", ObjParallelDatabaseDetails.DatabasePassword & "")
                        .AddWithValue("@DatabaseType", ObjParallelDatabaseDetails.DatabaseType & "")
                        .AddWithValue("@DatabaseUserName", ObjParallelDatabaseDetails.DatabaseUserName & "")
                        .AddWithValue("@Direction", ObjParallelDatabaseDetails.Direction & "")
                        .AddWithValue("@EmployeeCode", ObjParallelDatabaseDetails.EmployeeCode & "")
                        .AddWithValue("@LogDate", ObjParallelDatabaseDetails.LogDate & "")
                        .AddWithValue("@Port", ObjParallelDatabaseDetails.Port & "")
                        .AddWithValue("@ReservedField1", ObjParallelDatabaseDetails.ReservedField1 & "")
                        .AddWithValue("@ReservedField1Value", ObjParallelDatabaseDetails.ReservedField1Value & "")
                        .AddWithValue("@ReservedField2", ObjParallelDatabaseDetails.ReservedField2 & "")
                        .AddWithValue("@ReservedField2Value", ObjParallelDatabaseDetails.ReservedField2Value & "")
                        .AddWithValue("@Service", ObjParallelDatabaseDetails.Service & "")
                        .AddWithValue("@ServerName", ObjParallelDatabaseDetails.ServerName & "")
                        .AddWithValue("@TableName", ObjParallelDatabaseDetails.TableName & "")
                        .AddWithValue("@WorkCode", ObjParallelDatabaseDetails.WorkCode & "")
                        .AddWithValue("@LogTime", ObjParallelDatabaseDetails.LogTime & "")
                        .AddWithValue("@LogDateTime", ObjParallelDatabaseDetails.LogDateTime & "")
                        .AddWithValue("@LogTimeFormat", ObjParallelDatabaseDetails.LogTimeFormat & "")
                        .AddWithValue("@LogDateTimeFormat", ObjParallelDatabaseDetails.LogDateTimeFormat & "")
                        .AddWithValue("@LogDateFormat", ObjParallelDatabaseDetails.LogDateFormat & "")
                        .AddWithValue("@InValue", ObjParallelDatabaseDetails.InValue & "")
                        .AddWithValue("@OutValue", ObjParallelDatabaseDetails.OutValue & "")
                    End With
                    MyExecuteNonQuery(oCmdInsert)
                Else
                    Dim oCmd As OleDb.OleDbCommand
                    ' The UPDATE has no WHERE clause, so it rewrites every row. That matches the
                    ' single-row layout the insert branch sets up. Here ServerName comes before
                    ' Service, the reverse of the insert, and the parameter list below is ordered
                    ' to match.
                    oCmd = New OleDbCommand("Update ParallelDatabaseDetails set DatabaseName = ?, DatabasePassword=?,DatabaseType=?,DatabaseUserName=?,Direction=?,EmployeeCode=?,IsReservedField1=" & ObjParallelDatabaseDetails.IsReservedField1 & ",IsReservedField2= " & ObjParallelDatabaseDetails.IsReservedField2 & ",LogDate= ?,Port = ?,ReservedField1=?,ReservedField1Value=?, ReservedField2=?,ReservedField2Value=?,ServerName=?,Service=?,TableName=?,WorkCode=?,IsParallelDatabaseDowload=" & ObjParallelDatabaseDetails.IsParallelDatabaseDowload & ",LogTime=?,LogDateTime=?,LogTimeFormat=?,LogDateTimeFormat=?,LogDateFormat=?,InValue=?,OutValue=?")
                    With oCmd.Parameters
                        .AddWithValue("@DatabaseName", ObjParallelDatabaseDetails.DatabaseName & "")
                        .AddWithValue("@DatabasePassword", ObjParallelDatabaseDetails.DatabasePassword & "")
                        .AddWithValue("@DatabaseType", ObjParallelDatabaseDetails.DatabaseType & "")
                        .AddWithValue("@DatabaseUserName", ObjParallelDatabaseDetails.DatabaseUserName & "")
                        .AddWithValue("@Direction", ObjParallelDatabaseDetails.Direction & "")
                        .AddWithValue("@EmployeeCode", ObjParallelDatabaseDetails.EmployeeCode & "")
                        .AddWithValue("@LogDate", ObjParallelDatabaseDetails.LogDate & "")
                        .AddWithValue("@Port", ObjParallelDatabaseDetails.Port & "")
                        .AddWithValue("@ReservedField1", ObjParallelDatabaseDetails.ReservedField1 & "")
                        .AddWithValue("@ReservedField1Value", ObjParallelDatabaseDetails.ReservedField1Value & "")
                        .AddWithValue("@ReservedField2", ObjParallelDatabaseDetails.ReservedField2 & "")
                        .AddWithValue("@ReservedField2Value", ObjParallelDatabaseDetails.ReservedField2Value & "")
                        ' ServerName is added before Service to line up with the UPDATE's column
                        ' order. Swapping these two lines would store each value in the other
                        ' column.
                        .AddWithValue("@ServerName", ObjParallelDatabaseDetails.ServerName & "")
                        .AddWithValue("@Service", ObjParallelDatabaseDetails.Service & "")
                        .AddWithValue("@TableName", ObjParallelDatabaseDetails.TableName & "")
                        .AddWithValue("@WorkCode", ObjParallelDatabaseDetails.WorkCode & "")
                        .AddWithValue("@LogTime", ObjParallelDatabaseDetails.LogTime & "")
                        .AddWithValue("@LogDateTime", ObjParallelDatabaseDetails.LogDateTime & "")
                        .AddWithValue("@LogTimeFormat", ObjParallelDatabaseDetails.LogTimeFormat & "")
                        .AddWithValue("@LogDateTimeFormat", ObjParallelDatabaseDetails.LogDateTimeFormat & "")
                        .AddWithValue("@LogDateFormat", ObjParallelDatabaseDetails.LogDateFormat & "")
                        .AddWithValue("@InValue", ObjParallelDatabaseDetails.InValue & "")
                        .AddWithValue("@OutValue", ObjParallelDatabaseDetails.OutValue & "")
                    End With
                    MyExecuteNonQuery(oCmd)
                End If
            End If
        Catch ex As Exception
            objError.Message = ex.Message

        Finally
            UnloadDB()
        End Try
    End Sub
    ''' <summary>
    ''' Overwrites every row of ParallelAttLogExportDetails with the attendance-export settings. No
    ''' validation runs first, and no row is inserted. If the table is empty, the update affects
    ''' nothing and the settings are not saved, though no error is reported. objError must be an
    ''' existing instance.
    ''' </summary>
    Public Shared Sub UpdateParallelAttendanceLogsDatabaseDetails(ByRef ObjParallelAttLogExportDetails As ParallelAttLogExportDetails, ByRef objError As ErrorObj)
        Try
            setupDB()
            Dim oCmdUpdate As OleDb.OleDbCommand
            ' Only the ? marks are parameters. IsParallelDatabaseDowload and IsReservedField1 to 3
            ' are embedded in single quotes as text, so they take no position in the parameter
            ' list.
            Dim _strSQL As String = "update ParallelAttLogExportDetails set  " & _
                    "IsParallelDatabaseDowload='" & ObjParallelAttLogExportDetails.IsParallelDatabaseDowload & "'" & _
                    ",DatabaseType=?" & _
                    ", Service=?" & _
                    ", Port=?" & _
                    ", ServerName=?" & _
                    ", DatabaseName=?" & _
                    ", DatabaseUserName=?" & _
                    ", DatabasePassword=?" & _
                    ", TableName=?" & _
                    ", DBPath=?" & _
                    ", AttendanceDate=?" & _
                    ", AttendanceDateFormat=?" & _
                    ", EmployeeCode=?" & _
                    ", Company=?" & _
                    ", Category=?" & _
                    ", Department=?" & _
                    ", Designation=?" & _
                    ", EmployementType=?" & _
                    ", InDate=?" & _
                    ", InDateFormat=?" & _
                    ", InTime=?" & _
                    ", InTimeFormat=?" & _
                    ", InDevice=?" & _
                    ", InLocation=?" & _
                    ", OutDate=?" & _
                    ", OutDateFormat=?" & _
                    ",OutTime=?" & _
                    ", OutTimeFormat=?" & _
                    ", OutDevice=?" & _
                    ", OutLocation=?" & _
                    ",Status=?" & _
                    ", StatusCode=?" & _
                    ", Duration=?" & _
                    ", LateBy=?" & _
                    ", EarlyBy=?" & _
                    ", OverTime=?" & _
                    ", IsOnLeave=?" & _
                    ", LeaveType=?" & _
                    ", IsOnOD=?" & _
                    ", ODDuration=?" & _
                    ",PunchRecords=?" & _
                    ", ShiftName=?" & _
                    ", IsReservedField1='" & ObjParallelAttLogExportDetails.IsReservedField1 & "'" & _
                    ", IsReservedField2='" & ObjParallelAttLogExportDetails.IsReservedField2 & "'" & _
                    ", IsReservedField3='" & ObjParallelAttLogExportDetails.IsReservedField3 & "'" & _
                    ", ReservedField1=?" & _
                    ",ReservedField1Value=?" & _
                    ", ReservedField2=?" & _
                    ",ReservedField2Value=?" & _
                    ", ReservedField3=?" & _
                    ", ReservedField3Value=?"
            ' This command is built on objOLEConnection directly, whereas the other commands in
            ' this class are created without a connection before being executed.
            oCmdUpdate = New OleDb.OleDbCommand(_strSQL, objOLEConnection)
            ' The 48 parameters must stay in the exact order of the ? marks above. A column added
            ' to the SQL needs its AddWithValue call at the same position, or every later value
            ' shifts into the wrong column.
            With oCmdUpdate.Parameters
                .AddWithValue("@DatabaseType", ObjParallelAttLogExportDetails.DatabaseType & "")
                .AddWithValue("@Service", ObjParallelAttLogExportDetails.Service & "")
                .AddWithValue("@Port", ObjParallelAttLogExportDetails.Port & "")
                .AddWithValue("@ServerName", ObjParallelAttLogExportDetails.ServerName & "")
                .AddWithValue("@DatabaseName", ObjParallelAttLogExportDetails.DatabaseName & "")
                .AddWithValue("@DatabaseUserName", ObjParallelAttLogExportDetails.DatabaseUserName & "")
                .AddWithValue("@DatabasePassword", ObjParallelAttLogExportDetails.DatabasePassword & "")
                .AddWithValue("@TableName", ObjParallelAttLogExportDetails.TableName & "")
                .AddWithValue("@DBPath", ObjParallelAttLogExportDetails.DBPath & "")
                .AddWithValue("@AttendanceDate", ObjParallelAttLogExportDetails.AttendanceDate & "")
                .AddWithValue("@AttendanceDateFormat", ObjParallelAttLogExportDetails.AttendanceDateFormat & "")
                .AddWithValue("@EmployeeCode", ObjParallelAttLogExportDetails.EmployeeCode & "")
                .AddWithValue("@Company", ObjParallelAttLogExportDetails.Company & "")
                .AddWithValue("@Category", ObjParallelAttLogExportDetails.Category & "")
                .AddWithValue("@Department", ObjParallelAttLogExportDetails.Department & "")
                .AddWithValue("@Designation", ObjParallelAttLogExportDetails.Designation & "")
                .AddWithValue("@EmployementType", ObjParallelAttLogExportDetails.EmployementType & "")
                .AddWithValue("@InDate", ObjParallelAttLogExportDetails.InDate & "")
                .AddWithValue("@InDateFormat", ObjParallelAttLogExportDetails.InDateFormat & "")
                .AddWithValue("@InTime", ObjParallelAttLogExportDetails.InTime & "")
                .AddWithValue("@InTimeFormat", ObjParallelAttLogExportDetails.InTimeFormat & "")
                .AddWithValue("@InDevice", ObjParallelAttLogExportDetails.InDevice & "")
                .AddWithValue("@InLocation", ObjParallelAttLogExportDetails.InLocation & "")
                .AddWithValue("@OutDate", ObjParallelAttLogExportDetails.outDate & "")
                .AddWithValue("@OutDateFormat", ObjParallelAttLogExportDetails.outDateFormat & "")
                .AddWithValue("@OutTime", ObjParallelAttLogExportDetails.outTime & "")
                .AddWithValue("@OutTimeFormat", ObjParallelAttLogExportDetails.outTimeFormat & "")
                .AddWithValue("@OutDevice", ObjParallelAttLogExportDetails.outDevice & "")
                .AddWithValue("@OutLocation", ObjParallelAttLogExportDetails.outLocation & "")
                .AddWithValue("@Status", ObjParallelAttLogExportDetails.Status & "")
                .AddWithValue("@StatusCode", ObjParallelAttLogExportDetails.StatusCode & "")
                .AddWithValue("@Duration", ObjParallelAttLogExportDetails.Duration & "")
                .AddWithValue("@LateBy", ObjParallelAttLogExportDetails.LateBy & "")
                .AddWithValue("@EarlyBy", ObjParallelAttLogExportDetails.EarlyBy & "")
                .AddWithValue("@OverTime", ObjParallelAttLogExportDetails.OverTime & "")
                .AddWithValue("@IsOnLeave", ObjParallelAttLogExportDetails.IsOnLeave & "")
                .AddWithValue("@LeaveType", ObjParallelAttLogExportDetails.LeaveType & "")
                .AddWithValue("@IsOnOD", ObjParallelAttLogExportDetails.IsOnOD & "")
                .AddWithValue("@ODDuration", ObjParallelAttLogExportDetails.ODDuration & "")
                .AddWithValue("@PunchRecords", ObjParallelAttLogExportDetails.PunchRecords & "")
                .AddWithValue("@ShiftName", ObjParallelAttLogExportDetails.ShiftName & "")
                .AddWithValue("@ReservedField1", ObjParallelAttLogExportDetails.ReservedField1 & "")
                .AddWithValue("@ReservedField1Value", ObjParallelAttLogExportDetails.ReservedField1Value & "")
                .AddWithValue("@ReservedField2", ObjParallelAttLogExportDetails.ReservedField2 & "")
                .AddWithValue("@ReservedField2Value", ObjParallelAttLogExportDetails.ReservedField2Value & "")
                .AddWithValue("@ReservedField3", ObjParallelAttLogExportDetails.ReservedField3 & "")
                .AddWithValue("@ReservedField3Value", ObjParallelAttLogExportDetails.ReservedField3Value & "")
            End With
            ' MyExecuteNonQuery applies the update to all existing rows, because the statement has
            ' no WHERE clause.
            MyExecuteNonQuery(oCmdUpdate)

        Catch ex As Exception
            objError.Message = ex.Message

        Finally
            UnloadDB()
        End Try
    End Sub
#End Region


End Class
