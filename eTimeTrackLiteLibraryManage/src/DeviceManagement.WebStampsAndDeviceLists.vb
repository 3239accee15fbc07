#Region "Imports"
Imports System.Data.OleDb
Imports eTimeTrackLiteLibrary.DatabaseConnection

Imports System
Imports System.Drawing
Imports System.IO.Ports

Imports System.Data
Imports System.Drawing.Printing

Imports eTimeTrackLiteLibrary.Utilities.CommonFunctions
Imports eTimeTrackLiteLibrary.Utilities.Configurations

#End Region
Partial Public Class DeviceManagement
    Inherits DatabaseConnection
#Region "Declarations"
#End Region

#Region "Parallel Area"


    ''' <summary>
    ''' Looks up the active employee whose device code equals the trimmed DeviceCode, using its own
    ''' connection from setupDB1, and returns EmployeeId, EmployeeName and CompanyId through ByRef.
    ''' If none is found, it inserts an employee built from the device code, unless an active row
    ''' already uses that code as EmployeeCode or EmployeeCodeInDevice. Failures are never thrown:
    ''' the exception text goes into objError.Message.
    ''' </summary>
    Public Shared Sub getEmployeeIdbyDeviceCodeForWeb(ByVal DeviceCode As String, ByVal LoginUserId As Integer, ByRef EmployeeId As Integer, ByRef objError As Data.Common.ErrorObj, Optional ByRef EmployeeName As String = "", Optional ByRef CompanyId As Integer = 0)
        ' Zero is both the result callers see when nothing is found or created and the flag that
        ' switches on the auto-create branch below.
        EmployeeId = 0

        ' A fresh ErrorObj replaces whatever the caller passed, so an earlier message is discarded
        ' and an empty Message means success.
        objError = New Data.Common.ErrorObj()
        objError.Message = ""
        Dim objOleDbConnectionForWeb As OleDbConnection
        Dim objOleDbDataReaderForWeb As OleDbDataReader
        Try
            setupDB1(objOleDbConnectionForWeb)
            objOleDbConnectionForWeb.Open()


            ' Only rows with RecordStatus=1 match. A row with the same device code but any other
            ' status is ignored, and the insert branch can then add a second row for that code.
            Dim objOleDBCommand1 As New OleDbCommand("Select EmployeeId,CompanyId, EmployeeName From Employees Where EmployeeCodeInDevice=?  and RecordStatus=1 ")
            ' OLE DB binds the ? markers by position, so the order of AddWithValue calls matters
            ' and the parameter name does not.
            objOleDBCommand1.Parameters.AddWithValue("@EmployeeCodeInDevice", Trim(DeviceCode))

            objOleDBCommand1.CommandType = CommandType.Text
            objOleDBCommand1.Connection = objOleDbConnectionForWeb
            objOleDBCommand1.CommandText = RefineQueryForWeb(objOleDBCommand1.CommandText, objOleDbConnectionForWeb)
            objOleDbDataReaderForWeb = objOleDBCommand1.ExecuteReader()
            ' Only the first row is read, so if several active employees share a device code,
            ' which one is returned depends on the row order the database gives.
            If objOleDbDataReaderForWeb.Read Then
                EmployeeId = objOleDbDataReaderForWeb.Item("EmployeeId")
                EmployeeName = objOleDbDataReaderForWeb.Item("EmployeeName")
                CompanyId = objOleDbDataReaderForWeb.Item("CompanyId")
            End If
            objOleDBCommand1.Dispose()
            ' For example, a device code of " 105 " becomes "105" and is used as the employee
            ' code, the name and the device code of the new employee.
            If EmployeeId = 0 Then
                Dim objEmployee As New Data.Master.Employee
                objEmployee.EmployeeCode = Trim(DeviceCode)
                objEmployee.EmployeeName = Trim(DeviceCode)
                objEmployee.DeviceCode = Trim(DeviceCode)
                ' Fills StringCode and NumericCode from the code. Both are stored by the insert
                ' below.
                BreakStringIntoStringandNumber(objEmployee.EmployeeCode, objEmployee.StringCode, objEmployee.NumericCode)

                ' The short names are set only on the object. The insert below writes the numeric
                ' CompanyId, DepartmentId and CategoryId, which are all 1.
                objEmployee.CompanySName = "Default"
                objEmployee.CompanyId = 1
                objEmployee.DepartmentSName = "Default"
                objEmployee.DepartmentId = 1
                objEmployee.CategorySName = "Default"
                objEmployee.CategoryId = 1
                objEmployee.EmployementType = "Permanent"
                objEmployee.Gender = "Male"
                objEmployee.Status = "Working"
                objEmployee.Designation = ""

                ' HolidayGroup -1 and ShiftGroupId 0 are concatenated unquoted into the insert, so
                ' they are stored as numbers.
                objEmployee.HolidayGroup = -1
                objEmployee.Grade = ""
                objEmployee.ShiftGroupId = 0
                objEmployee.Team = ""
                Dim ReaderObject As OleDbDataReader
                Dim Sql As String
                Dim objOleDBCommand As OleDbCommand

                ' The check matches either column, so an active employee whose ordinary
                ' EmployeeCode equals this device code also blocks the insert. In that case no id
                ' is read from the matching row.
                objOleDBCommand = New OleDb.OleDbCommand("Select EmployeeId From Employees Where ( EmployeeCode=  ? or EmployeeCodeInDevice=? ) and EmployeeId <> " & objEmployee.EmployeeId & " and RecordStatus=1 ", objOleDbConnectionForWeb)
                objOleDBCommand.Parameters.AddWithValue("@EmployeeCode", Trim(objEmployee.EmployeeCode))
                objOleDBCommand.Parameters.AddWithValue("@EmployeeCodeInDevice", Trim(objEmployee.DeviceCode))
                ReaderObject = objOleDBCommand.ExecuteReader
                If Not ReaderObject.Read Then
                    ' Only name, code, device code, StringCode and NumericCode are bound as
                    ' parameters, and their five ? markers must stay in the same order as the
                    ' AddWithValue calls below. All other values are concatenated as literals,
                    ' with dates formatted yyyy-MM-dd.
                    Sql = "Insert into Employees(EmployeeName,EmployeeCode,Gender,CompanyId,DepartmentId,Designation,CategoryId,EmployementType,Status,DOJ,DOR,DOC,EmployeeCodeInDevice,StringCode,NumericCode,Location,Grade,Team,HolidayGroup,ShiftGroupId,ShiftRosterId,RecordStatus) values(?,?,'" & Trim(objEmployee.Gender) & "','" & objEmployee.CompanyId & "','" & objEmployee.DepartmentId & "','" & objEmployee.Designation & "','" & objEmployee.CategoryId & "','" & objEmployee.EmployementType & "','" & objEmployee.Status & "','" & objEmployee.DOJ.ToString("yyyy-MM-dd") & "','" & objEmployee.DOR.ToString("yyyy-MM-dd") & "','" & objEmployee.DOC.ToString("yyyy-MM-dd") & "',?,?,?,'" & objEmployee.Location & "','" & objEmployee.Grade & "','" & objEmployee.Team & "'," & objEmployee.HolidayGroup & "," & objEmployee.ShiftGroupId & "," & objEmployee.ShiftRosterId & ",1)"
                    objOleDBCommand = New OleDbCommand
                    objOleDBCommand.Connection = objOleDbConnectionForWeb
                    objOleDBCommand.CommandText = RefineQueryForWeb(Sql, objOleDbConnectionForWeb)
                    objOleDBCommand.Parameters.AddWithValue("@EmployeeName", Trim(objEmployee.EmployeeName))
                    objOleDBCommand.Parameters.AddWithValue("@EmployeeCode", Trim(objEmployee.EmployeeCode))
                    objOleDBCommand.Parameters.AddWithValue("@EmployeeCodeInDevice", Trim(objEmployee.DeviceCode))
                    ' If() turns a Nothing code part into an empty string, so the parameter always
                    ' carries a value.
                    objOleDBCommand.Parameters.AddWithValue("@StringCode", If(objEmployee.StringCode, ""))
                    objOleDBCommand.Parameters.AddWithValue("@NumericCode", If(objEmployee.NumericCode, ""))

                    objOleDBCommand.ExecuteNonQuery()
                    objOleDBCommand.Dispose()
                    ' The new id is taken as the largest EmployeeId in the table. This assumes the
                    ' row just inserted carries the highest id.
                    Sql = "Select max(EmployeeId) From Employees"
                    objOleDBCommand = New OleDbCommand
                    objOleDBCommand.Connection = objOleDbConnectionForWeb
                    objOleDBCommand.CommandText = RefineQueryForWeb(Sql, objOleDbConnectionForWeb)
                    ReaderObject = objOleDBCommand.ExecuteReader
                    If ReaderObject.Read Then objEmployee.EmployeeId = ReaderObject(0)
                End If
                ' If the duplicate check found a row, this copies objEmployee.EmployeeId as it
                ' stands, because nothing from the database was assigned to it.
                EmployeeId = objEmployee.EmployeeId
            End If
            ' The first reader stays open while the other commands run on the same connection, and
            ' it is closed only here, on the success path.
            objOleDbDataReaderForWeb.Close()
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            objOLEDBCommand.Dispose()
            ' Close is called only if the connection is still open, and Dispose runs on every
            ' path.
            If objOleDbConnectionForWeb.State <> ConnectionState.Closed Then
                objOleDbConnectionForWeb.Close()
            End If
            objOleDbConnectionForWeb.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Records that the device with this serial number executed an operation at the given time,
    ''' skipping the insert when a row with the same serial number and time already exists, so a
    ''' repeated report is stored once. objError is not reset here, so a message already in it
    ''' survives a successful call.
    ''' </summary>
    Public Shared Sub AddDeviceOperationLogs(ByVal DeviceOperationLogCode As Integer, ByVal DeviceOperationLogExecutedOn As String, ByVal SerialNumber As String, ByRef objError As eTimeTrackLiteLibrary.Data.Common.ErrorObj)
        Dim objOleDbConnectionForWeb As OleDbConnection
        Dim objOleDbDataReaderForWeb As OleDbDataReader
        Try
            setupDB1(objOleDbConnectionForWeb)
            objOleDbConnectionForWeb.Open()

            Dim objOleDbCommand As OleDbCommand
            ' The duplicate key is SerialNumber plus DeviceOperationLogExecutedOn only. A second
            ' report with the same pair but a different DeviceOperationLogCode is not stored.
            objOleDbCommand = New OleDbCommand("Select 1 from DeviceOperationLogs where SerialNumber=? and DeviceOperationLogExecutedOn=?")
            objOleDbCommand.Parameters.AddWithValue("@SerialNumber", If(SerialNumber, ""))
            objOleDbCommand.Parameters.AddWithValue("@DeviceOperationLogExecutedOn", If(DeviceOperationLogExecutedOn, ""))
            objOleDbCommand.CommandType = CommandType.Text
            objOleDbCommand.Connection = objOleDbConnectionForWeb
            objOleDbCommand.CommandText = RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnectionForWeb)
            objOleDbDataReaderForWeb = objOleDbCommand.ExecuteReader()
            objOleDbCommand.Dispose()
            If objOleDbDataReaderForWeb.Read() = False Then
                Dim objCmd As OleDbCommand
                ' The integer code is concatenated into the SQL. The two markers come in the order
                ' executed-on then serial, which is the reverse of the select above, and the
                ' parameter adds follow that order.
                objCmd = New OleDbCommand("Insert into DeviceOperationLogs(DeviceOperationLogCode, DeviceOperationLogExecutedOn, SerialNumber) values(" & DeviceOperationLogCode & ",?,?)")
                objCmd.Parameters.AddWithValue("@DeviceOperationLogExecutedOn", If(DeviceOperationLogExecutedOn, ""))
                objCmd.Parameters.AddWithValue("@SerialNumber", If(SerialNumber, ""))
                objCmd.CommandType = CommandType.Text
                objCmd.Connection = objOleDbConnectionForWeb
                objCmd.CommandText = RefineQueryForWeb(objCmd.CommandText, objOleDbConnectionForWeb)
                objCmd.ExecuteNonQuery()
            End If
            ' The reader is closed only after the insert has run on the same connection.
            objOleDbDataReaderForWeb.Close()
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            objOleDBCommand.Dispose()
            If objOleDbConnectionForWeb.State <> ConnectionState.Closed Then
                objOleDbConnectionForWeb.Close()
            End If
            objOleDbConnectionForWeb.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Copies the first row of ParallelDatabaseDetails into the caller's object. If the table is
    ''' empty, the object is left untouched and no error is set. The caller must pass non-Nothing
    ''' objects, because Message is written at the start and the fields are assigned directly.
    ''' </summary>
    Public Shared Sub GetParallelDatabaseDetailsForWeb(ByRef objParallelDatabaseDetails As eTimeTrackLiteLibrary.Data.Master.ParallelDatabaseDetails, ByRef objError As eTimeTrackLiteLibrary.Data.Common.ErrorObj)
        objError.Message = ""
        Dim objOleDbConnectionForWeb As OleDbConnection
        Dim objOleDbDataReaderForWeb As OleDbDataReader
        Try
            setupDB1(objOleDbConnectionForWeb)
            objOleDbConnectionForWeb.Open()
            Dim objOleDbCommand As OleDbCommand
            objOleDbCommand = New OleDbCommand()
            objOleDbCommand.CommandText = "select * from ParallelDatabaseDetails"
            objOleDbCommand.CommandType = CommandType.Text
            objOleDbCommand.Connection = objOleDbConnectionForWeb
            objOleDbCommand.CommandText = RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnectionForWeb)
            objOleDbDataReaderForWeb = objOleDbCommand.ExecuteReader()
            ' Each column is converted implicitly to its property type. A DBNull in any column
            ' raises a cast error that the Catch below records, and the fields assigned before
            ' that column keep their new values.
            If objOleDbDataReaderForWeb.Read Then
                objParallelDatabaseDetails.DatabaseName = objOleDbDataReaderForWeb("DatabaseName")
                objParallelDatabaseDetails.DatabasePassword = objOleDbDataReaderForWeb("DatabasePassword")
                objParallelDatabaseDetails.DatabaseType = objOleDbDataReaderForWeb("DatabaseType")
                ' DatabaseUserName is the only value trimmed. The other text columns are copied as
                ' stored.
                objParallelDatabaseDetails.DatabaseUserName = Trim(objOleDbDataReaderForWeb("DatabaseUserName"))
                objParallelDatabaseDetails.EmployeeCode = objOleDbDataReaderForWeb("EmployeeCode")
                objParallelDatabaseDetails.IsReservedField1 = objOleDbDataReaderForWeb("IsReservedField1")
                objParallelDatabaseDetails.IsReservedField2 = objOleDbDataReaderForWeb("IsReservedField2")
                objParallelDatabaseDetails.Port = objOleDbDataReaderForWeb("Port")
                objParallelDatabaseDetails.ReservedField1 = objOleDbDataReaderForWeb("ReservedField1")
                objParallelDatabaseDetails.ReservedField1Value = objOleDbDataReaderForWeb("ReservedField1Value")
                objParallelDatabaseDetails.ReservedField2 = objOleDbDataReaderForWeb("ReservedField2")
                objParallelDatabaseDetails.ReservedField2Value = objOleDbDataReaderForWeb("ReservedField2Value")
                objParallelDatabaseDetails.ServerName = objOleDbDataReaderForWeb("ServerName")
                objParallelDatabaseDetails.Service = objOleDbDataReaderForWeb("Service")
                objParallelDatabaseDetails.TableName = objOleDbDataReaderForWeb("TableName")
                objParallelDatabaseDetails.WorkCode = objOleDbDataReaderForWeb("WorkCode")
                objParallelDatabaseDetails.IsParallelDatabaseDowload = objOleDbDataReaderForWeb("IsParallelDatabaseDowload")
                objParallelDatabaseDetails.LogTime = objOleDbDataReaderForWeb("LogTime")
                objParallelDatabaseDetails.LogTimeFormat = objOleDbDataReaderForWeb("LogTimeFormat")
                objParallelDatabaseDetails.LogDateTime = objOleDbDataReaderForWeb("LogDateTime")
                objParallelDatabaseDetails.LogDateTimeFormat = objOleDbDataReaderForWeb("LogDateTimeFormat")
                objParallelDatabaseDetails.LogDate = objOleDbDataReaderForWeb("LogDate")
                objParallelDatabaseDetails.LogDateFormat = objOleDbDataReaderForWeb("LogDateFormat")
                objParallelDatabaseDetails.Direction = objOleDbDataReaderForWeb("Direction")
                objParallelDatabaseDetails.InValue = objOleDbDataReaderForWeb("InValue")
                objParallelDatabaseDetails.OutValue = objOleDbDataReaderForWeb("OutValue")
            End If
            objOleDbDataReaderForWeb.Close()
            objOleDbCommand.Dispose()
        Catch ex As Exception
            ' The Catch replaces objError with a new object, so the caller's reference to the old
            ' object will not see the message.
            objError = New Data.Common.ErrorObj
            objError.Message = ex.Message
        Finally
            objOleDBCommand.Dispose()
            If objOleDbConnectionForWeb.State <> ConnectionState.Closed Then
                objOleDbConnectionForWeb.Close()
            End If
            objOleDbConnectionForWeb.Dispose()
        End Try
    End Sub

#End Region

#Region "Get Transactions from device - Added on 12th Aug 2014"
    ''' <summary>
    ''' Writes TransactionStamp into every Devices row with this serial number. An unknown serial
    ''' updates nothing and raises no error. The inner Try records a failure in objErrorObj.Message,
    ''' and the outer Finally releases the connection either way.
    ''' </summary>
    Public Shared Sub UpdateDeviceTransactionStampBySerialNumber(ByVal SerialNumber As String, ByRef TransactionStamp As String, ByRef objErrorObj As Data.Common.ErrorObj)
        Dim objOleDbConnectionForWeb As OleDbConnection
        Try
            Dim objOleDbCommand As OleDbCommand
            Try
                setupDB1(objOleDbConnectionForWeb)
                objOleDbConnectionForWeb.Open()

                objOleDbCommand = New OleDbCommand()
                objOleDbCommand.CommandType = CommandType.Text
                objOleDbCommand.Connection = objOleDbConnectionForWeb
                objOleDbCommand.CommandText = "Update Devices set TransactionStamp=? where SerialNumber= ?"
                ' TransactionStamp is passed ByRef but only read. A Nothing value is stored as an
                ' empty string.
                objOleDbCommand.Parameters.AddWithValue("@TransactionStamp", If(TransactionStamp, ""))
                objOleDbCommand.Parameters.AddWithValue("@SerialNumber", If(SerialNumber, ""))
                objOleDbCommand.CommandText = RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnectionForWeb)
                objOleDbCommand.ExecuteNonQuery()
                objOleDbCommand.Dispose()
            Catch ex As Exception
                objErrorObj.Message = ex.Message
            End Try
        Finally
            objOleDBCommand.Dispose()
            If objOleDbConnectionForWeb.State <> ConnectionState.Closed Then
                objOleDbConnectionForWeb.Close()
            End If
            objOleDbConnectionForWeb.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as UpdateDeviceTransactionStampBySerialNumber but for the LastPing column.
    ''' Both values come from the caller as text and are stored without parsing.
    ''' </summary>
    Public Shared Sub UpdateDeviceLastPingBySerialNumber(ByVal SerialNumber As String, ByRef LastPing As String, ByRef objErrorObj As Data.Common.ErrorObj)
        '' added on June 16th 2016

        Dim objOleDbConnectionForWeb As OleDbConnection
        Try
            Dim objOleDbCommand As OleDbCommand
            Try
                setupDB1(objOleDbConnectionForWeb)
                objOleDbConnectionForWeb.Open()

                objOleDbCommand = New OleDbCommand()
                objOleDbCommand.CommandText = "Update Devices set LastPing =? where SerialNumber= ?"
                ' The LastPing parameter is added before SerialNumber to match the order of the
                ' two markers in the statement.
                objOleDbCommand.Parameters.AddWithValue("@LastPing", If(LastPing, ""))
                objOleDbCommand.Parameters.AddWithValue("@SerialNumber", If(SerialNumber, ""))

                objOleDbCommand.CommandType = CommandType.Text
                objOleDbCommand.Connection = objOleDbConnectionForWeb
                objOleDbCommand.CommandText = RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnectionForWeb)
                objOleDbCommand.ExecuteNonQuery()
                objOleDbCommand.Dispose()

            Catch ex As Exception
                objErrorObj.Message = ex.Message
            End Try
        Finally
            objOleDBCommand.Dispose()
            If objOleDbConnectionForWeb.State <> ConnectionState.Closed Then
                objOleDbConnectionForWeb.Close()
            End If
            objOleDbConnectionForWeb.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the first Devices row for the serial number and returns three of its columns. An
    ''' unknown serial leaves all three ByRef strings unchanged. If a column is DBNull, the error is
    ''' recorded and the columns read before it, in the order TransactionStamp, OpStamp, TimeZone,
    ''' keep their new values.
    ''' </summary>
    Public Shared Sub GetDeviceTransactionStampAndOpStampAndTimeZoneBySerialNumber(ByVal SerialNumber As String,
                                                                                       ByRef TransactionStamp As String, ByRef TimeZone As String, ByRef OpStamp As String, ByRef objError As Data.Common.ErrorObj)
        Dim objOleDbConnectionForWeb As OleDbConnection
        Dim objOleDbDataReaderForWeb As OleDbDataReader


        Try
            setupDB1(objOleDbConnectionForWeb)
            objOleDbConnectionForWeb.Open()
            Dim objOleDbCommand As OleDbCommand
            objOleDbCommand = New OleDbCommand()
            objOleDbCommand.CommandText = "select * from Devices where SerialNumber= ?"
            objOleDbCommand.Parameters.AddWithValue("@SerialNumber", If(SerialNumber, ""))
            objOleDbCommand.CommandType = CommandType.Text
            objOleDbCommand.Connection = objOleDbConnectionForWeb
            objOleDbCommand.CommandText = RefineQueryForWeb(objOleDbCommand.CommandText, objOleDbConnectionForWeb)
            objOleDbDataReaderForWeb = objOleDbCommand.ExecuteReader()
            If objOleDbDataReaderForWeb.Read Then
                TransactionStamp = objOleDbDataReaderForWeb("TransactionStamp")
                OpStamp = objOleDbDataReaderForWeb("OpStamp")
                TimeZone = objOleDbDataReaderForWeb("TimeZone")
            End If
            objOleDbDataReaderForWeb.Close()
            objOleDbCommand.Dispose()
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            objOleDBCommand.Dispose()
            If objOleDbConnectionForWeb.State <> ConnectionState.Closed Then
                objOleDbConnectionForWeb.Close()
            End If
            objOleDbConnectionForWeb.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Adapts query text to the connection's provider by exact string comparison. For sqloledb and
    ''' OraOLEDB.Oracle, # delimiters after WHERE become single quotes. For Oracle, an empty ''
    ''' literal also becomes a single space and the 'del_'+ concatenation becomes ||. Text for any
    ''' other provider is returned unchanged.
    ''' </summary>
    Private Shared Function RefineQueryForWeb(ByVal SQLString As String, ByVal objOLEConnection As OleDbConnection) As String
        If (objOLEConnection.Provider = "sqloledb" Or objOLEConnection.Provider = "OraOLEDB.Oracle") Then
            SQLString = ReplaceHashAfterWhereForWeb(SQLString)
        End If
        If (objOLEConnection.Provider = "OraOLEDB.Oracle") Then
            ' Oracle treats an empty string literal as NULL, so '' is sent as ' '. Any '' inside a
            ' longer quoted literal, such as an escaped quote, is rewritten as well.
            SQLString = SQLString.Replace("''", "' '")
            SQLString = SQLString.Replace("'del_'+", "'del_' ||")
        End If
        Return SQLString
    End Function
    ''' <summary>
    ''' Splits the query at the first "where", found case-insensitively. Text before it is kept as
    ''' is, and every # from there to the end becomes a single quote. For example, "select * from T
    ''' where d=#x#" becomes "select * from T where d='x'". Because the search finds the first
    ''' match, a name containing "where" earlier in the text moves the split point there.
    ''' </summary>
    Public Shared Function ReplaceHashAfterWhereForWeb(ByVal str As String) As String
        Dim results As String = ""
        Dim idx As Integer = 0
        idx = str.ToLower().IndexOf("where")
        Dim part1 As String = ""
        Dim part2 As String = ""
        If (idx > -1) Then
            part1 = str.Substring(0, idx)
            ' The length str.Length - part1.Length takes everything from "where" to the end of the
            ' string.
            part2 = str.Substring(idx, str.Length - part1.Length)
            results = part1 & part2.Replace("#", "'")
        Else
            results = str
        End If
        Return results
    End Function
#End Region

#Region "Device Management"
    ''' <summary>
    ''' On the shared connection from setupDB, lists the distinct employees found in
    ''' vw_DeviceLogList under the caller's filter. It then repeats the query for every base table
    ''' whose name matches DeviceLogs_ and adds each employee whose EmployeeCodeInDevice is not yet
    ''' present. FilterExperession is inserted verbatim, so it must be a valid SQL condition.
    ''' </summary>
    Public Shared Sub GetDeviceUsersListByDeviceId(ByRef SourceDataSet As DataSet, ByVal FilterExperession As String, ByRef objError As Data.Common.ErrorObj, Optional ByVal AscDesc As String = " asc")
        Try
            setupDB()
            Dim objOleDbCommand As New OleDbCommand
            objOleDbCommand.CommandText = "select distinct EmployeeId,EmployeeName,EmployeeCodeInDevice,EmployeeCode,CompanySName,DepartmentSName,Location,CategorySName,EmployeesStatus,EmployementType from (select * from  ( " & vw_DeviceLogList & " )  a  where " & FilterExperession & ") b"
            MyFill(objOleDbCommand, SourceDataSet)
            ' Keying the table on EmployeeCodeInDevice lets GetDuplicateUser use Rows.Find. If the
            ' first result holds two rows with the same device code, setting the key throws and
            ' the Catch below records the error.
            SourceDataSet.Tables(0).PrimaryKey = New DataColumn() {SourceDataSet.Tables(0).Columns("EmployeeCodeInDevice")}
            ' The fourth restriction, TABLE_TYPE = "TABLE", limits the schema list to base tables,
            ' so views are left out.
            Dim restictions() As String = {Nothing, Nothing, Nothing, "TABLE"}
            Dim tables As DataTable = objOLEConnection.GetSchema("tables", restictions)
            Dim DtDevice_Logs As DataView
            ' In a DataView LIKE expression only % and * are wildcards, so the underscore is
            ' literal. The plain DeviceLogs table, already queried above, does not match.
            DtDevice_Logs = New DataView(tables, "TABLE_NAME like  '%DeviceLogs_%'", "", System.Data.DataViewRowState.CurrentRows)


            Dim i As Integer
            Dim MonthDeviceLogList As String
            i = 0
            While i <= DtDevice_Logs.ToTable().Rows.Count() - 1
                ' Every occurrence of "DeviceLogs" in the view text is replaced, so the same query
                ' runs against a table such as DeviceLogs_X.
                MonthDeviceLogList = vw_DeviceLogList.Replace("DeviceLogs", DtDevice_Logs.ToTable().Rows(i).Item("TABLE_NAME"))
                objOleDbCommand.CommandText = "select distinct EmployeeId,EmployeeName,EmployeeCodeInDevice,EmployeeCode,CompanySName,DepartmentSName,Location,CategorySName,EmployeesStatus,EmployementType from (select * from  ( " & MonthDeviceLogList & " )  a  where " & FilterExperession & ") b"

                ' When the earlier queries returned no rows, this table's rows go straight into
                ' the keyed table. Otherwise they go into a scratch table and are merged row by
                ' row.
                If SourceDataSet.Tables(0).Rows.Count <= 0 Then
                    ' An error from one table is swallowed, so the remaining tables are still
                    ' read.
                    Try
                        MyTableFill(objOleDbCommand, SourceDataSet.Tables(0))
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        Dim dt1 As New DataTable
                        MyTableFill(objOleDbCommand, dt1)

                        Dim dtview As DataView = dt1.DefaultView
                        Dim j As Integer
                        For j = 0 To dtview.Count - 1
                            ' A row already present wins, so for each device code the first table
                            ' that yielded it supplies the row.
                            Dim dataRow = GetDuplicateUser(SourceDataSet.Tables(0), dtview.Item(j).Item("EmployeeCodeInDevice"))
                            If dataRow Is Nothing Then
                                SourceDataSet.Tables(0).ImportRow(dtview.Item(j).Row)
                            End If
                        Next

                    Catch ex As Exception

                    End Try
                End If
                i = i + 1
            End While

        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            ' UnloadDB(False) runs on both success and failure to release the shared connection.
            UnloadDB(False)
        End Try
    End Sub
    ''' <summary>
    ''' Rows.Find needs a primary key on dt_Data whose single column holds the device code. It
    ''' returns Nothing when no row matches.
    ''' </summary>
    Public Shared Function GetDuplicateUser(ByVal dt_Data As DataTable, ByVal EmployeeCodeInDevice As String) As DataRow
        Return dt_Data.Rows.Find(New Object() {EmployeeCodeInDevice})
    End Function
    ''' <summary>
    ''' Wraps vw_DeviceCommands in a subquery, appends the caller's raw filter, and returns the
    ''' default view of the first filled table. On error, objdataview is left as the caller passed
    ''' it.
    ''' </summary>
    Public Shared Sub GetDeviceCommands(ByRef objdataview As DataView, ByVal FilterExpression As String, ByRef objError As Data.Common.ErrorObj)
        Try
            setupDB()
            Dim objOLECmd As OleDbCommand
            objOLECmd = New OleDbCommand
            objOLECmd.CommandText = "select * from  ( " & vw_DeviceCommands & " )  a  where " & FilterExpression
            Dim ds As New DataSet()
            MyFill(objOLECmd, ds)
            objdataview = ds.Tables(0).DefaultView()
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same pattern as GetDeviceCommands but reads vw_DeviceOperationLogs, which is
    ''' where the rows stored by AddDeviceOperationLogs are read back.
    ''' </summary>
    Public Shared Sub GetDeviceOperationLogs(ByRef objdataview As DataView, ByVal FilterExpression As String, ByRef objError As Data.Common.ErrorObj)
        Try
            setupDB()
            Dim objOLECmd As OleDbCommand
            objOLECmd = New OleDbCommand
            objOLECmd.CommandText = "select * from  ( " & vw_DeviceOperationLogs & " )  a  where " & FilterExpression
            Dim ds As New DataSet()
            MyFill(objOLECmd, ds)
            objdataview = ds.Tables(0).DefaultView()
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same pattern as GetDeviceCommands, reading vw_DeviceErrorMessages. The filter
    ''' must be a complete WHERE condition, because "where" is always appended.
    ''' </summary>
    Public Shared Sub GetDeviceErrorMesages(ByRef objdataview As DataView, ByVal FilterExpression As String, ByRef objError As Data.Common.ErrorObj)
        Try
            setupDB()
            Dim objOLECmd As OleDbCommand
            objOLECmd = New OleDbCommand
            objOLECmd.CommandText = "select * from  ( " & vw_DeviceErrorMessages & " )  a  where " & FilterExpression
            Dim ds As New DataSet()
            MyFill(objOLECmd, ds)
            objdataview = ds.Tables(0).DefaultView()
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the command with this id. If no row matches, nothing changes and no error is set. On
    ''' failure, objError is replaced by a new object that carries the message.
    ''' </summary>
    Public Shared Sub DeleteDeviceCommandById(ByVal DeviceCommandId As Integer, ByRef objError As Data.Common.ErrorObj)
        Try
            setupDB()
            Dim objOLECmd As OleDbCommand
            objOLECmd = New OleDbCommand
            objOLECmd.CommandText = "Delete  from DeviceCommands where DeviceCommandId= " & DeviceCommandId
            MyExecuteNonQuery(objOLECmd)
        Catch ex As Exception
            objError = New Data.Common.ErrorObj
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub
#End Region

End Class
