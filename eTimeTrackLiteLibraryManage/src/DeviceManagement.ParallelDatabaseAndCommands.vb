Imports System
Imports System.Web
Imports System.Data
Imports System.Management
Imports System.Timers
Imports CKL = eTimeTrackLiteLibrary
Imports eTimeTrackLiteLibrary.LogFile
Imports eTimeTrackLiteLibrary.Misc
Imports eTimeTrackLiteLibrary.Data.Accessories
Imports eTimeTrackLiteLibrary.Data.Common
Imports eTimeTrackLiteLibrary.Data.Report
Imports eTimeTrackLiteLibrary.Data.Master
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Data.Common
Imports eTimeTrackLiteLibrary.DatabaseLayer
Imports eTimeTrackLiteLibrary.Transactions
Imports System.Data.Odbc
Imports eTimeTrackLiteLibrary.Data.Transactions
Partial Public Class DeviceManagement
    Inherits DatabaseConnection

#Region "Parallel Database Download"
    ''' <summary>
    ''' Saves and reads the settings for copying logs into a second "parallel" database, writes
    ''' single log rows into that external database, and keeps a queue of commands for devices keyed
    ''' by serial number. The settings methods work on the application's own database through the
    ''' shared setupDB, MyExecuteReader, MyExecuteNonQuery and UnloadDB helpers, and each call opens
    ''' and then unloads the database. The Add*ToParallel* methods instead open their own OleDb or
    ''' ODBC connection from a connection string the caller supplies, and run a duplicate-check
    ''' query the caller built before the insert it also built. Device commands go through three
    ''' stages: AddDeviceCommand stores a row as 'Pending', GetDeviceCommandsBySerialNumber returns
    ''' the pending rows for one device in ascending id order, and UpdateDeviceCommandStatus records
    ''' the outcome by id. No method rethrows an exception it catches; it copies the exception's
    ''' message into the ErrorObj, so callers must pass an instance and check its Message
    ''' afterwards.
    ''' </summary>
    Public Shared Sub UpdateIsParrelDatabaseDownloadEnabled(ByRef ObjParallelDatabaseDetails As ParallelDatabaseDetails, ByRef objError As ErrorObj)
     Try
            setupDB()
            Dim strSql As String = ""
            ' The row count picks between insert and update. The table holds a single settings
            ' row, so a count of 0 means first-time save and any other count means overwrite.
            Dim ObjOleDbCommand1 As OleDbCommand = New OleDbCommand("select count(*) from ParallelDatabaseDetails")
            Dim ObjOleDbDataReader As OleDbDataReader
            ObjOleDbDataReader = MyExecuteReader(ObjOleDbCommand1)
            If ObjOleDbDataReader.Read Then

                ' The reader value is a string compared with the number 0. VB converts it for the
                ' comparison, so "0" takes the insert branch.
                If ObjOleDbDataReader(0).ToString = 0 Then
                    Dim ObjOleDbCommand2 As OleDbCommand
                    strSql = "Insert Into ParallelDatabaseDetails(DatabaseName,DatabasePassword,DatabaseType,DatabaseUserName,Direction,EmployeeCode,IsReservedField1,IsReservedField2,LogDate,Port,ReservedField1,ReservedField1Value,ReservedField2,ReservedField2Value,Service,ServerName,TableName,WorkCode,IsParallelDatabaseDowload) " & _
                       "values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

                    ObjOleDbCommand2 = New OleDbCommand(strSql)
                    With ObjParallelDatabaseDetails
                        ' OleDb binds "?" markers by position and ignores parameter names. This
                        ' array must therefore follow the column list above exactly. Service comes
                        ' before ServerName here because the insert lists its columns in that
                        ' order.
                        For Each Value As Object In New Object() {.DatabaseName, .DatabasePassword, .DatabaseType, .DatabaseUserName, .Direction, .EmployeeCode, .IsReservedField1, .IsReservedField2, .LogDate, .Port, .ReservedField1, .ReservedField1Value, .ReservedField2, .ReservedField2Value, .Service, .ServerName, .TableName, .WorkCode, .IsParallelDatabaseDowload}
                            ' A Nothing property is sent as an empty string, which keeps every
                            ' placeholder bound. Value-type properties are boxed and are never
                            ' Nothing, so they go through unchanged.
                            ObjOleDbCommand2.Parameters.AddWithValue("?", If(Value, ""))
                        Next
                    End With
                    MyExecuteNonQuery(ObjOleDbCommand2)

                Else
                    Dim ObjOleDbCommand3 As OleDbCommand
                    ' There is no WHERE clause, so every row in the table is rewritten. That
                    ' matches the single-row rule the count check relies on.
                    strSql = "Update ParallelDatabaseDetails set DatabaseName = ?, DatabasePassword=?,DatabaseType=?,DatabaseUserName=?,Direction=?,EmployeeCode=?,IsReservedField1=" & _
                        "?,IsReservedField2= ?,LogDate= ?,Port = ?,ReservedField1=?,ReservedField1Value=?, ReservedField2=?,ReservedField2Value=" & _
                        "?,ServerName=?,Service=?,TableName=?,WorkCode=?,IsParallelDatabaseDowload=?"

                    ObjOleDbCommand3 = New OleDbCommand(strSql)
                    With ObjParallelDatabaseDetails
                        ' In this array ServerName comes before Service, to match the order of the
                        ' SET list in the update, which differs from the insert.
                        For Each Value As Object In New Object() {.DatabaseName, .DatabasePassword, .DatabaseType, .DatabaseUserName, .Direction, .EmployeeCode, .IsReservedField1, .IsReservedField2, .LogDate, .Port, .ReservedField1, .ReservedField1Value, .ReservedField2, .ReservedField2Value, .ServerName, .Service, .TableName, .WorkCode, .IsParallelDatabaseDowload}
                            ObjOleDbCommand3.Parameters.AddWithValue("?", If(Value, ""))
                        Next
                    End With
                    MyExecuteNonQuery(ObjOleDbCommand3)
                End If

            End If
        Catch ex As Exception
            ' Failures, including a failed open or a constraint error, become a message on the
            ' caller's ErrorObj. Because of this the caller must have passed a non-Nothing object.
            objError.Message = ex.Message
        Finally
            ' Runs whether the query succeeded or failed, so the shared database is always
            ' released.
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the caller's object from the first row of the settings table. If the table is empty
    ''' the object is left as it was and no error is set.
    ''' </summary>
    Public Shared Sub GetParallelDatabaseDetails(ByRef objParallelDatabaseDetails As ParallelDatabaseDetails, ByRef objError As ErrorObj)
        ' The message is cleared before any work starts, so an empty Message after the call means
        ' success. This line requires objError to be a non-Nothing instance.
        objError.Message = ""
        Try
            setupDB()
            Dim ObjOleDbDataReader As OleDbDataReader

            Dim ObjOleDbCommand As OleDbCommand = New OleDbCommand
            ObjOleDbCommand.CommandText = "select * from ParallelDatabaseDetails"
            ObjOleDbDataReader = eTimeTrackLiteLibrary.DatabaseConnection.MyExecuteReader(ObjOleDbCommand)

            If ObjOleDbDataReader.Read Then
                ' Each column is assigned straight to the property with an implicit conversion. A
                ' DBNull in any column throws, which leaves the fields before it filled and those
                ' after it untouched, and sends the message to objError.
                objParallelDatabaseDetails.DatabaseName = ObjOleDbDataReader("DatabaseName")
                objParallelDatabaseDetails.DatabasePassword = ObjOleDbDataReader("DatabasePassword")
                objParallelDatabaseDetails.DatabaseType = ObjOleDbDataReader("DatabaseType")
                ' Only the user name is trimmed; the other text values keep any padding they have
                ' in the table.
                objParallelDatabaseDetails.DatabaseUserName = Trim(ObjOleDbDataReader("DatabaseUserName"))

                objParallelDatabaseDetails.EmployeeCode = ObjOleDbDataReader("EmployeeCode")
                objParallelDatabaseDetails.IsReservedField1 = ObjOleDbDataReader("IsReservedField1")
                objParallelDatabaseDetails.IsReservedField2 = ObjOleDbDataReader("IsReservedField2")

                objParallelDatabaseDetails.Port = ObjOleDbDataReader("Port")
                objParallelDatabaseDetails.ReservedField1 = ObjOleDbDataReader("ReservedField1")
                objParallelDatabaseDetails.ReservedField1Value = ObjOleDbDataReader("ReservedField1Value")
                objParallelDatabaseDetails.ReservedField2 = ObjOleDbDataReader("ReservedField2")
                objParallelDatabaseDetails.ReservedField2Value = ObjOleDbDataReader("ReservedField2Value")
                objParallelDatabaseDetails.ServerName = ObjOleDbDataReader("ServerName")
                objParallelDatabaseDetails.Service = ObjOleDbDataReader("Service")
                objParallelDatabaseDetails.TableName = ObjOleDbDataReader("TableName")
                objParallelDatabaseDetails.WorkCode = ObjOleDbDataReader("WorkCode")
                objParallelDatabaseDetails.IsParallelDatabaseDowload = ObjOleDbDataReader("IsParallelDatabaseDowload")
                ' UpdateIsParrelDatabaseDownloadEnabled does not write LogTime, LogTimeFormat,
                ' LogDateTime, LogDateTimeFormat, LogDateFormat, InValue or OutValue. Those values
                ' are read from whatever the row already holds.
                objParallelDatabaseDetails.LogTime = ObjOleDbDataReader("LogTime")
                objParallelDatabaseDetails.LogTimeFormat = ObjOleDbDataReader("LogTimeFormat")
                objParallelDatabaseDetails.LogDateTime = ObjOleDbDataReader("LogDateTime")
                objParallelDatabaseDetails.LogDateTimeFormat = ObjOleDbDataReader("LogDateTimeFormat")
                objParallelDatabaseDetails.LogDate = ObjOleDbDataReader("LogDate")
                objParallelDatabaseDetails.LogDateFormat = ObjOleDbDataReader("LogDateFormat")
                objParallelDatabaseDetails.Direction = ObjOleDbDataReader("Direction")
                objParallelDatabaseDetails.InValue = ObjOleDbDataReader("InValue")
                objParallelDatabaseDetails.OutValue = ObjOleDbDataReader("OutValue")
            End If
        Catch ex As Exception
            ' objError is ByRef, so the caller's variable now points to a fresh ErrorObj. Any
            ' other reference the caller kept to the old object does not see this message.
            objError = New ErrorObj
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Works the same way as GetParallelDatabaseDetails, but reads the attendance-export settings
    ''' table, which has extra columns for paths, organisation fields, in/out punches and status.
    ''' Only the first row is read, and an empty table leaves the object unchanged.
    ''' </summary>
    Public Shared Sub GetAttendanceLogsParallelDatabaseDetails(ByRef objParallelAttLogExportDetails As ParallelAttLogExportDetails, ByRef objError As ErrorObj)
        objError.Message = ""
        Try
            setupDB()
            Dim ObjOleDbDataReader As OleDbDataReader

            Dim ObjOleDbCommand As OleDbCommand = New OleDbCommand
            ObjOleDbCommand.CommandText = "select * from ParallelAttLogExportDetails"
            ObjOleDbDataReader = eTimeTrackLiteLibrary.DatabaseConnection.MyExecuteReader(ObjOleDbCommand)

            If ObjOleDbDataReader.Read Then
                objParallelAttLogExportDetails.DatabaseName = ObjOleDbDataReader("DatabaseName")
                objParallelAttLogExportDetails.DatabasePassword = ObjOleDbDataReader("DatabasePassword")
                objParallelAttLogExportDetails.DatabaseType = ObjOleDbDataReader("DatabaseType")
                objParallelAttLogExportDetails.DatabaseUserName = Trim(ObjOleDbDataReader("DatabaseUserName"))
                objParallelAttLogExportDetails.ServerName = ObjOleDbDataReader("ServerName")
                objParallelAttLogExportDetails.Service = ObjOleDbDataReader("Service")
                objParallelAttLogExportDetails.TableName = ObjOleDbDataReader("TableName")
                objParallelAttLogExportDetails.DBPath = ObjOleDbDataReader("DBPath")

                objParallelAttLogExportDetails.EmployeeCode = ObjOleDbDataReader("EmployeeCode")
                objParallelAttLogExportDetails.IsReservedField1 = ObjOleDbDataReader("IsReservedField1")
                objParallelAttLogExportDetails.IsReservedField2 = ObjOleDbDataReader("IsReservedField2")
                objParallelAttLogExportDetails.IsReservedField3 = ObjOleDbDataReader("IsReservedField3")

                objParallelAttLogExportDetails.Port = ObjOleDbDataReader("Port")
                objParallelAttLogExportDetails.ReservedField1 = ObjOleDbDataReader("ReservedField1")
                objParallelAttLogExportDetails.ReservedField1Value = ObjOleDbDataReader("ReservedField1Value")
                objParallelAttLogExportDetails.ReservedField3 = ObjOleDbDataReader("ReservedField3")
                objParallelAttLogExportDetails.ReservedField3Value = ObjOleDbDataReader("ReservedField3Value")
                objParallelAttLogExportDetails.ReservedField2 = ObjOleDbDataReader("ReservedField2")
                objParallelAttLogExportDetails.ReservedField2Value = ObjOleDbDataReader("ReservedField2Value")

                objParallelAttLogExportDetails.IsParallelDatabaseDowload = ObjOleDbDataReader("IsParallelDatabaseDowload")

                objParallelAttLogExportDetails.AttendanceDate = ObjOleDbDataReader("AttendanceDate")
                objParallelAttLogExportDetails.AttendanceDateFormat = ObjOleDbDataReader("AttendanceDateFormat")
                objParallelAttLogExportDetails.EmployeeCode = ObjOleDbDataReader("EmployeeCode")
                objParallelAttLogExportDetails.Company = ObjOleDbDataReader("Company")
                objParallelAttLogExportDetails.Category = ObjOleDbDataReader("Category")
                objParallelAttLogExportDetails.Department = ObjOleDbDataReader("Department")
                objParallelAttLogExportDetails.Designation = ObjOleDbDataReader("Designation")
                objParallelAttLogExportDetails.EmployementType = ObjOleDbDataReader("EmployementType")
                objParallelAttLogExportDetails.InDate = ObjOleDbDataReader("InDate")
                objParallelAttLogExportDetails.InDateFormat = ObjOleDbDataReader("InDateFormat")
                objParallelAttLogExportDetails.InTime = ObjOleDbDataReader("InTime")
                objParallelAttLogExportDetails.InTimeFormat = ObjOleDbDataReader("InTimeFormat")
                objParallelAttLogExportDetails.InDevice = ObjOleDbDataReader("InDevice")
                objParallelAttLogExportDetails.InLocation = ObjOleDbDataReader("InLocation")
                objParallelAttLogExportDetails.outDate = ObjOleDbDataReader("OutDate")
                objParallelAttLogExportDetails.outDateFormat = ObjOleDbDataReader("OutDateFormat")
                objParallelAttLogExportDetails.outTime = ObjOleDbDataReader("OutTime")
                objParallelAttLogExportDetails.outTimeFormat = ObjOleDbDataReader("OutTimeFormat")
                objParallelAttLogExportDetails.outDevice = ObjOleDbDataReader("OutDevice")
                objParallelAttLogExportDetails.outLocation = ObjOleDbDataReader("OutLocation")
                objParallelAttLogExportDetails.ODDuration = ObjOleDbDataReader("ODDuration")
                objParallelAttLogExportDetails.PunchRecords = ObjOleDbDataReader("PunchRecords")
                objParallelAttLogExportDetails.ShiftName = ObjOleDbDataReader("ShiftName")
                objParallelAttLogExportDetails.IsOnOD = ObjOleDbDataReader("IsOnOD")
                objParallelAttLogExportDetails.LeaveType = ObjOleDbDataReader("LeaveType")
                objParallelAttLogExportDetails.IsOnLeave = ObjOleDbDataReader("IsOnLeave")
                objParallelAttLogExportDetails.OverTime = ObjOleDbDataReader("OverTime")
                objParallelAttLogExportDetails.EarlyBy = ObjOleDbDataReader("EarlyBy")
                objParallelAttLogExportDetails.LateBy = ObjOleDbDataReader("LateBy")
                objParallelAttLogExportDetails.Duration = ObjOleDbDataReader("Duration")
                objParallelAttLogExportDetails.StatusCode = ObjOleDbDataReader("StatusCode")
                objParallelAttLogExportDetails.Status = ObjOleDbDataReader("Status")
            End If
        Catch ex As Exception
            ' Replaces the caller's ErrorObj, the same as in GetParallelDatabaseDetails.
            objError = New ErrorObj
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Both SQL strings arrive fully built, so this method adds no parameters and does no escaping.
    ''' It opens a fresh OleDb connection, runs the check and inserts only when the check finds
    ''' nothing.
    ''' </summary>
    Public Shared Sub AddDeviceLogsToParallelDatabase(ByVal InsertQuery As String, ByVal DuplicacyCheckQuery As String, ByVal strConnectionString As String, ByRef objError As ErrorObj)
        Dim CommandObj As OleDbCommand
        Dim InsertCommandObj As OleDbCommand
        Dim ConnectionObj As OleDbConnection
        Dim datareader As OleDbDataReader

        Try

            ConnectionObj = New OleDbConnection(strConnectionString)
            CommandObj = New OleDbCommand
            ConnectionObj.Open()
            CommandObj.Connection = ConnectionObj
            CommandObj.CommandType = CommandType.Text
            CommandObj.CommandText = DuplicacyCheckQuery
            datareader = CommandObj.ExecuteReader()

            ' "Duplicate" means the check returned at least one row. The check must be a filtered
            ' SELECT. A COUNT(*) query always returns one row, even when its value is 0, so with
            ' that query the insert would never run.
            If Not datareader.Read() Then
                InsertCommandObj = New OleDbCommand

                ' The insert runs on the same connection while the check's reader is still open.
                ' The reader is closed only after the insert.
                InsertCommandObj.Connection = ConnectionObj
                InsertCommandObj.CommandType = CommandType.Text
                InsertCommandObj.CommandText = InsertQuery
                InsertCommandObj.ExecuteNonQuery()
            End If
            datareader.Close()

        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            ' ConnectionObj is still Nothing if the constructor threw, for example on a malformed
            ' connection string. In that case this cleanup is skipped.
            If ConnectionObj IsNot Nothing Then
                CommandObj.Dispose()
                ' The connection is closed only if it is open, because Open itself may have been
                ' the call that failed.
                If Not ConnectionObj.State = ConnectionState.Closed Then
                    ConnectionObj.Close()
                End If
                ConnectionObj.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The ODBC form of AddDeviceLogsToParallelDatabase, used for databases reached through an ODBC
    ''' connection string. It follows the same check-then-insert rule: any row returned by the check
    ''' suppresses the insert.
    ''' </summary>
    Public Shared Sub AddDeviceLogsToParallelMySqlDatabase(ByVal InsertQuery As String, ByVal DuplicacyCheckQuery As String, ByVal strConnectionString As String, ByRef objError As ErrorObj)
        Dim ConnectionObj As OdbcConnection = New Odbc.OdbcConnection
        Dim DuplicacycommandObj As OdbcCommand = New OdbcCommand
        ConnectionObj.ConnectionString = strConnectionString
        Try
            ConnectionObj.Open()
            DuplicacycommandObj.Connection = ConnectionObj
            DuplicacycommandObj.CommandType = CommandType.Text
            DuplicacycommandObj.CommandText = DuplicacyCheckQuery
            Dim datareader As OdbcDataReader
            datareader = DuplicacycommandObj.ExecuteReader
            If Not datareader.Read Then
                ' The same variable is reused for the insert command. The check's reader stays
                ' open on the connection until the Close below.
                DuplicacycommandObj = New OdbcCommand
                DuplicacycommandObj.Connection = ConnectionObj
                DuplicacycommandObj.CommandType = CommandType.Text
                DuplicacycommandObj.CommandText = InsertQuery
                DuplicacycommandObj.ExecuteNonQuery()
            End If
            datareader.Close()
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            ' These run even when Open failed. Calling Close on a connection that is already
            ' closed has no effect in ADO.NET, so no state check is needed here.
            ConnectionObj.Close()
            ConnectionObj.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the device-log version, both queries first pass through RefineQueryForWeb with this
    ''' connection before they are run. The connection and commands are created outside the Try, so
    ''' an exception from the connection constructor reaches the caller instead of objError.
    ''' </summary>
    Public Shared Sub AddAttendanceLogsToParallelDatabase(ByVal InsertQuery As String, ByVal DuplicacyCheckQuery As String, ByVal strConnectionString As String, ByRef objError As ErrorObj)
        Dim CommandObj As OleDbCommand
        Dim InsertCommandObj As OleDbCommand
        Dim ConnectionObj As OleDbConnection = New OleDbConnection(strConnectionString)

        CommandObj = New OleDbCommand(RefineQueryForWeb(DuplicacyCheckQuery, ConnectionObj), ConnectionObj)
        InsertCommandObj = New OleDbCommand(RefineQueryForWeb(InsertQuery, ConnectionObj), ConnectionObj)

        Try
            ConnectionObj.Open()
            ' The reader is not closed explicitly. Closing the connection in Finally ends it.
            Dim datareader As OleDbDataReader = CommandObj.ExecuteReader()
            ' As in the device-log methods, any row from the check counts as an existing record
            ' and the insert is skipped.
            If Not datareader.Read() Then
                
                InsertCommandObj.ExecuteNonQuery()
            End If
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            ConnectionObj.Close()
            CommandObj.Dispose()
            InsertCommandObj.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The ODBC form of AddAttendanceLogsToParallelDatabase. Unlike the OleDb form, it runs both
    ''' queries exactly as given, without RefineQueryForWeb.
    ''' </summary>
    Public Shared Sub AddAttendanceLogsToParallelMySqlDatabase(ByVal InsertQuery As String, ByVal DuplicacyCheckQuery As String, ByVal strConnectionString As String, ByRef objError As ErrorObj)
        Dim ConnectionObj As OdbcConnection = New Odbc.OdbcConnection
        Dim DuplicacycommandObj As OdbcCommand = New OdbcCommand
        ConnectionObj.ConnectionString = strConnectionString
        Try
            ConnectionObj.Open()

            DuplicacycommandObj.Connection = ConnectionObj
            DuplicacycommandObj.CommandType = CommandType.Text
            DuplicacycommandObj.CommandText = DuplicacyCheckQuery
            Dim datareader As OdbcDataReader = DuplicacycommandObj.ExecuteReader
            If Not datareader.Read Then
                DuplicacycommandObj = New OdbcCommand
                DuplicacycommandObj.Connection = ConnectionObj

                DuplicacycommandObj.CommandType = CommandType.Text
                DuplicacycommandObj.CommandText = InsertQuery
                DuplicacycommandObj.ExecuteNonQuery()
            End If
            datareader.Close()

        Catch ex As Exception
            objError.Message = ex.Message

        Finally
            ConnectionObj.Close()
            ConnectionObj.Dispose()
        End Try

    End Sub
#End Region


#Region "DeviceCommands"

    ''' <summary>
    ''' Queues one command for the device with the given serial number. Creation and execution dates
    ''' are stored as the strings the caller passes, with no parsing.
    ''' </summary>
    Public Shared Sub AddDeviceCommand(ByVal SerialNumber As String, _
                                       ByVal objDeviceCommand As DeviceCommand, _
                                       ByVal CreationDate As String, _
                                       ByVal ExecutionDate As String, _
                                       ByRef objError As ErrorObj)
        Try

            setupDB()
            ' Status is fixed to 'Pending' in the SQL. That is the only status
            ' GetDeviceCommandsBySerialNumber returns, so a new command becomes visible to it
            ' straight away.
            Dim ObjOleDbCommand As OleDbCommand = New OleDbCommand("insert into DeviceCommands(Title, DeviceCommand, SerialNumber, Status, Type, CreationDate, ExecutionDate) values(?,?,?,'Pending',?,?,?)")
            ' The parameter names are only labels. OleDb fills the markers in the order the
            ' parameters are added, so this order must match the column list, which skips the
            ' literal Status column.
            ObjOleDbCommand.Parameters.AddWithValue("@Title", objDeviceCommand.Title)
            ObjOleDbCommand.Parameters.AddWithValue("@DeviceCommand", objDeviceCommand.Command)
            ObjOleDbCommand.Parameters.AddWithValue("@SerialNumber", SerialNumber)
            ObjOleDbCommand.Parameters.AddWithValue("@Type", objDeviceCommand.Type)
            ObjOleDbCommand.Parameters.AddWithValue("@CreationDate", CreationDate)
            ObjOleDbCommand.Parameters.AddWithValue("@ExecutionDate", ExecutionDate)
            MyExecuteNonQuery(ObjOleDbCommand)

        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Appends each pending command for the serial number to the caller's ArrayList without
    ''' clearing it first, so existing entries stay. objError is ByVal, but setting its Message
    ''' still reaches the caller because the object itself is shared.
    ''' </summary>
    Public Shared Sub GetDeviceCommandsBySerialNumber(ByVal SerialNumber As String, ByVal objDeviceCommands As System.Collections.ArrayList, ByVal objError As ErrorObj)
        Dim objDbConnection As OleDbConnection
        Try
            ' setupDB1 supplies a separate connection through the ByRef argument. This method
            ' opens and disposes that connection itself instead of using the shared UnloadDB.
            setupDB1(objDbConnection)
            objDbConnection.Open()
            Dim cmd As OleDb.OleDbCommand
            ' Ascending DeviceCommandId returns commands in the order they were stored, assuming
            ' ids increase on insert. This gives the caller a first-in, first-out queue.
            cmd = New OleDbCommand("SELECT * FROM DeviceCommands WHERE SerialNumber=? AND Status='Pending' ORDER BY DeviceCommandId asc")
            cmd.Parameters.AddWithValue("@SerialNumber", SerialNumber)
            cmd.CommandType = CommandType.Text
            cmd.Connection = objDbConnection
            ' The text is rewritten after the parameter is added. The parameter stays attached, so
            ' the rewrite must keep the single "?" marker.
            cmd.CommandText = RefineQueryForWeb(cmd.CommandText, objDbConnection)
            Dim DataReaderObj As OleDbDataReader
            Dim objdevicecommand As DeviceCommand
            DataReaderObj = cmd.ExecuteReader()
            Do While (DataReaderObj.Read())
                objdevicecommand = New DeviceCommand
                ' Only the id, type, title and command text are loaded. Status and dates are not
                ' needed because every row returned is 'Pending'.
                objdevicecommand.DeviceCommandId = DataReaderObj("DeviceCommandId")
                objdevicecommand.Type = DataReaderObj("Type")
                objdevicecommand.Title = DataReaderObj("Title")
                objdevicecommand.Command = DataReaderObj("DeviceCommand")
                objDeviceCommands.Add(objdevicecommand)
            Loop
            DataReaderObj.Close()
            cmd.Dispose()

        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            If Not objDbConnection.State = ConnectionState.Closed Then
                objDbConnection.Close()
            End If
            objDbConnection.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Moves a command out of the pending queue, or records another status, and stamps its
    ''' execution date. Any status other than 'Pending' stops GetDeviceCommandsBySerialNumber from
    ''' returning that command again.
    ''' </summary>
    Public Shared Sub UpdateDeviceCommandStatus(ByVal DeviceCommandId As Integer, ByVal Status As String, ByVal ExecutionDate As String, ByRef objErrorObj As ErrorObj)
        Dim objDbConnection As OleDbConnection
        Try
            setupDB1(objDbConnection)
            objDbConnection.Open()
            Dim Command As OleDbCommand = New OleDbCommand
            Command.CommandType = CommandType.Text
            Command.Connection = objDbConnection
            ' The id is an Integer, so joining it into the text adds only digits. For example, id
            ' 42 gives "WHERE DeviceCommandId=42". Status and date go through positional
            ' parameters, in that order.
            Command.CommandText = "update DeviceCommands set Status=? , ExecutionDate=? WHERE DeviceCommandId=" & DeviceCommandId
            Command.Parameters.AddWithValue("@Status", Status)
            Command.Parameters.AddWithValue("@ExecutionDate", ExecutionDate)
            ' The text is rewritten after both parameters are added. The two "?" markers must
            ' survive the rewrite in the same order.
            Command.CommandText = RefineQueryForWeb(Command.CommandText, objDbConnection)
            Command.ExecuteNonQuery()
            Command.Dispose()
        Catch ex As Exception
            objErrorObj.Message = ex.Message
        Finally
            ' The connection is closed only when it is open, because either the setup or Open may
            ' be the step that threw.
            If Not objDbConnection.State = ConnectionState.Closed Then
                objDbConnection.Close()
            End If
            objDbConnection.Dispose()
        End Try
    End Sub

#End Region

End Class
