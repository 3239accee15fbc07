Option Strict Off
Option Explicit On

Imports eTimeTrackLiteLibrary.DBOperations
Imports eTimeTrackLiteLibrary.Utilities
Imports eTimeTrackLiteLibrary.Data.Master
Imports eTimeTrackLiteLibrary.Data.Common

Imports System.Data.OleDb

Partial Public Class DeviceManagement
    Inherits DatabaseConnection

    ''' <summary>
    ''' Returns status rows joined to their devices as a DataView. FilterExpression is appended
    ''' verbatim after "and", so it must be a complete SQL condition on the joined columns. An empty
    ''' string leaves a dangling "and", the query fails, and the error text goes to objError.
    ''' objError is not created here, so the caller must pass an instance and clear its Message
    ''' beforehand. On failure objdataview keeps the value it came in with.
    ''' </summary>
    Public Shared Sub GetDeviceStatusLogsWithFilterExpression(ByRef objdataview As System.Data.DataView, ByVal FilterExpression As String, ByRef objError As ErrorObj)
        Try
            DatabaseConnection.setupDB()
            Dim cmd As OleDbCommand = New OleDbCommand
            ' Although the join is RIGHT, a status row with no matching device has a null
            ' Devices.DeviceId. NOT IN gives unknown for null, so the WHERE drops such rows.
            cmd.CommandText = "SELECT Devices.DeviceId, Devices.DeviceFName, Devices.DeviceDirection, Devices.DeviceSName, Devices.SerialNumber, Devices.ConnectionType, Devices.IpAddress, Devices.BaudRate, Devices.ComPort, Devices.LastLogDownloadDate, Devices.CommKey, Devices.TransactionStamp, Devices.LastPing, Devices.DeviceType, Devices.OpStamp, DevicesStatus.DeviceStatus, DevicesStatus.LastDeviceStatusOn FROM Devices RIGHT JOIN DevicesStatus ON Devices.DeviceId = DevicesStatus.DeviceId where Devices.DeviceId not in (1,2) and " & FilterExpression '1 For LogFastGate
            Dim objdataset As New DataSet
            DatabaseConnection.MyFill(cmd, objdataset)
            ' The view is the DefaultView of the first table in the filled DataSet, so any Sort or
            ' RowFilter the caller applies acts on the in-memory rows only.
            objdataview = objdataset.Tables(0).DefaultView
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Same contract as GetDeviceStatusLogsWithFilterExpression, but joined to
    ''' DeviceConnectivityLogs. A device yields one row per log entry, and FilterExpression can use
    ''' DeviceConnectivityLogs.Status or StatusDateTime.
    ''' </summary>
    Public Shared Sub GetDeviceConnectivityLogStatusWithFilterExpression(ByRef objdataview As System.Data.DataView, ByVal FilterExpression As String, ByRef objError As ErrorObj)
        Try
            DatabaseConnection.setupDB()
            Dim cmd As OleDbCommand = New OleDbCommand
            cmd.CommandText = "SELECT Devices.DeviceId, Devices.DeviceFName, Devices.DeviceDirection, Devices.DeviceSName, Devices.SerialNumber, Devices.ConnectionType, Devices.IpAddress, Devices.BaudRate, Devices.ComPort, Devices.LastLogDownloadDate, Devices.CommKey, Devices.TransactionStamp, Devices.LastPing, Devices.DeviceType, Devices.OpStamp, DeviceConnectivityLogs.Status, DeviceConnectivityLogs.StatusDateTime FROM Devices RIGHT JOIN DeviceConnectivityLogs ON Devices.DeviceId = DeviceConnectivityLogs.DeviceId where Devices.DeviceId not in (1,2) and " & FilterExpression '1 For LogFastGate
            Dim objdataset As New DataSet
            DatabaseConnection.MyFill(cmd, objdataset)
            objdataview = objdataset.Tables(0).DefaultView
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the filter methods, this resets objError first, so an empty Message after the call
    ''' means the query succeeded.
    ''' </summary>
    Public Shared Sub GetTCPIPDeviceDetails(ByRef objdataview As System.Data.DataView, ByRef objError As ErrorObj)

        objError = New ErrorObj
        objError.Message = ""
        Try
            DatabaseConnection.setupDB()

            Dim objDataSet As DataSet
            Dim cmd As OleDbCommand = New OleDbCommand

            ' The literal 'Tcp/IP' must match the stored ConnectionType exactly. ValidateDevice
            ' uses the same literal to decide when an IP address is required.
            cmd.CommandText = "Select * From Devices where DeviceId not in (1,2) and ConnectionType='Tcp/IP'"
            objDataSet = New DataSet
            DatabaseConnection.MyFill(cmd, objDataSet)

            objdataview = objDataSet.Tables(0).DefaultView
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Appends one RecordList per device to the caller's list, using DeviceId as Id and the short
    ''' name as Name. The list is not cleared and must already exist, so calling twice with the same
    ''' list duplicates every device.
    ''' </summary>
    Public Shared Sub GetDeviceNamesList(ByRef objDeviceList As ArrayList, ByRef objError As ErrorObj)
        Dim objDeviceReader As OleDbDataReader
        Dim objDevice As RecordList

        objError = New ErrorObj()
        objError.Message = ""
        Try

            DatabaseConnection.setupDB()
            Dim cmd As OleDbCommand = New OleDbCommand
            cmd.CommandText = "select * from Devices where DeviceId not in(1,2)"
            objDeviceReader = DatabaseConnection.MyExecuteReader(cmd)
            ' If reading a row throws, the loop ends in the Catch and the devices already added
            ' stay in the list.
            Do While objDeviceReader.Read()
                objDevice = New RecordList
                objDevice.Id = objDeviceReader("DeviceId")
                objDevice.Name = objDeviceReader("DeviceSName")
                objDeviceList.Add(objDevice)
                objDevice = Nothing
            Loop

        Catch ex As Exception

            objError.Message = ex.Message

        Finally
            UnloadDB()
        End Try
    End Sub
    ''' <summary>
    ''' Fills objDict with code-to-name pairs, and every exception is swallowed, so the caller gets
    ''' no error signal. Dictionary.Add throws on a key already present. A repeated code, or a
    ''' dictionary that already holds a code being read, ends the loop there and leaves the
    ''' dictionary partly filled. objDict must not be Nothing.
    ''' </summary>
    Public Shared Sub GetVerificationMode(ByRef objDict As Dictionary(Of String, String))
        Dim objVerificationModeReader As OleDbDataReader

        Try

            DatabaseConnection.setupDB()
            Dim cmd As OleDbCommand = New OleDbCommand
            cmd.CommandText = "select * from VerificationMode"
            objVerificationModeReader = DatabaseConnection.MyExecuteReader(cmd)
            Do While objVerificationModeReader.Read()
                objDict.Add(objVerificationModeReader("VerifyMethodCode"), objVerificationModeReader("VerifyMethodName"))
            Loop

        Catch ex As Exception

        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as GetVerificationMode, with AttStateCode as keys and AttStateName as values.
    ''' Failures, including duplicate keys, stop the fill silently.
    ''' </summary>
    Public Shared Sub GetAttendanceStates(ByRef objDict As Dictionary(Of String, String))
        Dim objAttendanceStateReader As OleDbDataReader

        Try

            DatabaseConnection.setupDB()
            Dim cmd As OleDbCommand = New OleDbCommand
            cmd.CommandText = "select * from AttendanceStates"
            objAttendanceStateReader = DatabaseConnection.MyExecuteReader(cmd)
            Do While objAttendanceStateReader.Read()
                objDict.Add(objAttendanceStateReader("AttStateCode"), objAttendanceStateReader("AttStateName"))
            Loop

        Catch ex As Exception

        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Returns "" when valid, otherwise the message. VB string equality treats Nothing as "", so a
    ''' null number is rejected. Whitespace such as "  " passes because nothing is trimmed, unlike
    ''' ValidateEmpCode.
    ''' </summary>
    Private Shared Function ValidateEmpRFID(ByVal RFID As String) As String

        If RFID = "" Then
            Return "Please Enter RFID Card Number."
        End If

        Return ""
    End Function

    Public Shared Function ValidateEmpCode(ByVal EmpCode As String) As String

        ' Trim turns Nothing into "", so null, empty and blank codes all get the message.
        If Trim(EmpCode) = "" Then
            Return "Please Enter Employee Code."
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Returns the first failing message in a fixed order, or "" when valid. It also returns ""
    ''' when parallel download is off, and then nothing else is checked. Example: IsReservedField1
    ''' set with ReservedField1 "Col" and a blank value passes the name check and returns "Please
    ''' Enter ReservedField1 Default Value."
    ''' </summary>
    Public Shared Function ValidateParallelDatabaseDetails(ByVal objParallelDatabaseDetails As ParallelDatabaseDetails) As String
        If Not objParallelDatabaseDetails.IsParallelDatabaseDowload Then Return ""
        If Trim(objParallelDatabaseDetails.DatabaseType) = "" Then Return "Please Select Database Type."
        If Trim(objParallelDatabaseDetails.ServerName) = "" Then Return "Please Enter Server Name."
        ' The database name is required only for these two types. They are compared exactly and
        ' without Trim, so any other type value skips this check.
        If objParallelDatabaseDetails.DatabaseType = "MS SQL Server" Or objParallelDatabaseDetails.DatabaseType = "My Sql" Then
            If Trim(objParallelDatabaseDetails.DatabaseName) = "" Then Return "Please Enter Database Name."
        End If
        If Trim(objParallelDatabaseDetails.TableName) = "" Then Return "Please Enter Table Name."
        If objParallelDatabaseDetails.IsReservedField1 Then
            If Trim(objParallelDatabaseDetails.ReservedField1) = "" Then Return "Please Enter ReservedField1 Name."
        End If
        If objParallelDatabaseDetails.IsReservedField1 Then
            If Trim(objParallelDatabaseDetails.ReservedField1Value) = "" Then Return "Please Enter ReservedField1 Default Value."
        End If
        If objParallelDatabaseDetails.IsReservedField2 Then
            If Trim(objParallelDatabaseDetails.ReservedField2) = "" Then Return "Please Enter ReservedField2 Name."
        End If
        If objParallelDatabaseDetails.IsReservedField2 Then
            If Trim(objParallelDatabaseDetails.ReservedField2Value) = "" Then Return "Please Enter ReservedField2 value."
        End If

        Return ""
    End Function


    ''' <summary>
    ''' Required fields and length limits on the object are checked first, then three database
    ''' queries for uniqueness, and the first non-empty message wins. The limits reject only lengths
    ''' above them, so a 250-character full name or a 50-character short name passes. Lengths are
    ''' measured before trimming. An IP address is required only when ConnectionType is exactly
    ''' "Tcp/IP".
    ''' </summary>
    Public Shared Function ValidateDevice(ByVal objDevice As Device) As String
        If Trim(objDevice.DeviceFName) = "" Then Return "Please Enter Device Full Name."
        If Len(objDevice.DeviceFName) > 250 Then Return "Please Enter Device Full Name with less than 250 characters."
        If Trim(objDevice.DeviceSName) = "" Then Return "Please Enter Short Name."
        If Len(objDevice.DeviceSName) > 50 Then Return "Please Enter Short Name with less than 50 characters."
        If Trim(objDevice.SerialNumber) = "" Then Return "Please Enter Device Serial Number."
        If Trim(objDevice.IpAddress) = "" And objDevice.ConnectionType = "Tcp/IP" Then Return "Please Enter Device Ip Address."
        If Not CommonFunctions.ValidateInteger(objDevice.CommKey) Then Return "Please Enter Comm Key as a numeric value."
        If Len(objDevice.DeviceLocation) > 50 Then Return "Please Enter Device Location with less than 50 characters."

        ' Each uniqueness check runs twice when it fails, once to test and once to fetch the
        ' message, so two queries and two setupDB/UnloadDB cycles occur. These checks return
        ' ex.Message on a database error, so a failed query also blocks validation with the
        ' exception text.
        If ValidateDeviceFullName(objDevice.DeviceId, objDevice.DeviceFName) <> "" Then
            Return ValidateDeviceFullName(objDevice.DeviceId, objDevice.DeviceFName)
        End If
        If ValidateDeviceShortName(objDevice.DeviceId, objDevice.DeviceSName) <> "" Then
            Return ValidateDeviceShortName(objDevice.DeviceId, objDevice.DeviceSName)
        End If
        If ValidateDeviceSerialNumber(objDevice.DeviceId, objDevice.SerialNumber) <> "" Then
            Return ValidateDeviceSerialNumber(objDevice.DeviceId, objDevice.SerialNumber)
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Looks for another device already using this short name. Rows with the given DeviceId are
    ''' excluded so that re-saving an existing device does not clash with itself. If device 5 is
    ''' edited to the short name held by device 7, row 7 is found and the message is returned. The
    ''' name is bound to the "?" marker, while DeviceId is concatenated as an integer. The Return
    ''' inside Try still runs the Finally.
    ''' </summary>
    Public Shared Function ValidateDeviceShortName(ByVal DeviceId As Integer, ByVal DeviceShortName As String) As String
        Dim objReader As OleDbDataReader

        Try
            DatabaseConnection.setupDB()

            Dim objcmd As OleDbCommand = New OleDbCommand("Select DeviceId From Devices  Where DeviceSName=  ?  and DeviceId <> " & DeviceId)
            objcmd.Parameters.AddWithValue("@DeviceSName", If(DeviceShortName, ""))
            objReader = DatabaseConnection.MyExecuteReader(objcmd)
            If objReader.Read Then
                Return "Device Short Name is Already Exists"
            End If

        Catch ex As Exception
            Return ex.Message

        Finally
            UnloadDB(False)
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Same check as ValidateDeviceShortName applied to SerialNumber. Returns "" when no other
    ''' device has it, the message when one does, or the exception text on failure.
    ''' </summary>
    Public Shared Function ValidateDeviceSerialNumber(ByVal DeviceId As Integer, ByVal SerialNumber As String) As String
        Dim objReader As OleDbDataReader

        Try
            DatabaseConnection.setupDB()

            Dim objcmd As OleDbCommand = New OleDbCommand("Select DeviceId From Devices  Where SerialNumber=  ?  and DeviceId <> " & DeviceId)
            objcmd.Parameters.AddWithValue("@SerialNumber", If(SerialNumber, ""))
            objReader = DatabaseConnection.MyExecuteReader(objcmd)
            If objReader.Read Then
                Return "Device Serial Number is Already Exists"
            End If

        Catch ex As Exception
            Return ex.Message

        Finally
            UnloadDB(False)
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Same check for the full name; ValidateDevice runs it first of the three uniqueness checks.
    ''' </summary>
    Public Shared Function ValidateDeviceFullName(ByVal DeviceId As Integer, ByVal DeviceFullName As String) As String
        Dim objReader As OleDbDataReader

        Try
            DatabaseConnection.setupDB()

            Dim objcmd As OleDbCommand = New OleDbCommand("Select DeviceId From Devices  Where DeviceFName=  ?  and DeviceId <> " & DeviceId)
            objcmd.Parameters.AddWithValue("@DeviceFName", If(DeviceFullName, ""))
            objReader = DatabaseConnection.MyExecuteReader(objcmd)
            If objReader.Read Then
                Return "Device Full Name is Already Exists"
            End If

        Catch ex As Exception
            Return ex.Message

        Finally
            UnloadDB(False)
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Sets EmpName from the first employee whose device code matches; with no match EmpName keeps
    ''' its incoming value. objError is neither created nor cleared here, so the caller must pass an
    ''' instance.
    ''' </summary>
    Public Shared Sub GetEmpNameByEmpDeviceCode(ByVal EmpDeviceCode As String, ByRef EmpName As String, ByRef objError As ErrorObj)
        Dim objReader As OleDbDataReader

        Try
            DatabaseConnection.setupDB()
            Dim cmd As OleDbCommand = New OleDbCommand
            cmd.CommandText = "select EmployeeName from Employees where EmployeeCodeInDevice= ?"
            cmd.Parameters.AddWithValue("@EmployeeCodeInDevice", If(EmpDeviceCode, ""))
            objReader = DatabaseConnection.MyExecuteReader(cmd)
            If objReader.Read() Then
                EmpName = objReader("EmployeeName")
            End If

        Catch ex As Exception
            objError.Message = ex.Message

        Finally
            UnloadDB()
        End Try
    End Sub

    Public Shared Sub GetEmpNameByEmpCode(ByVal EmpCode As String, ByRef EmpName As String, ByRef objError As ErrorObj)
        Dim objReader As OleDbDataReader
        Dim objCmd As OleDbCommand

        ' The validation result overwrites Message before any query, so a valid code leaves
        ' Message as "". objError must already exist, or this line throws to the caller, since it
        ' sits outside the Try.
        objError.Message = ValidateEmpCode(EmpCode)
        If objError.Message <> "" Then Exit Sub

        Try

            DatabaseConnection.setupDB()
            objCmd = New OleDbCommand
            objCmd.CommandType = CommandType.Text
            objCmd.CommandText = "select EmployeeName from Employees where EmployeeCode= ?"
            objCmd.Parameters.AddWithValue("@EmployeeCode", If(EmpCode, ""))
            objReader = DatabaseConnection.MyExecuteReader(objCmd)
            If objReader.Read() Then
                EmpName = objReader("EmployeeName")
            End If

        Catch ex As Exception
            objError.Message = ex.Message

        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Appends every fingerprint template and its BioId for the employee, each followed by a comma,
    ''' so two rows with BioId 3 and 4 add "3,4," to FPID. Both outputs are appended to, not
    ''' replaced, so callers should pass empty strings.
    ''' </summary>
    Public Shared Sub GetEmpFPByEmpDeviceCode(ByVal EmpDeviceCode As String, ByRef FP As String, ByRef FPID As String, ByRef objError As ErrorObj, ByVal BioVersion As String)
        Dim objReader As OleDbDataReader
        Dim objReader1 As OleDbDataReader
        Dim EmployeeId As Integer

        Try
            DatabaseConnection.setupDB()
            Dim objcmd1 As OleDbCommand = New OleDbCommand("Select EmployeeId  From Employees where  EmployeeCodeInDevice=?")
            objcmd1.Parameters.AddWithValue("@EmployeeCodeInDevice", If(EmpDeviceCode, ""))
            objReader1 = DatabaseConnection.MyExecuteReader(objcmd1)
            ' With no matching employee, EmployeeId stays 0 and the second query still runs with
            ' 0.
            If objReader1.Read Then
                EmployeeId = objReader1("EmployeeId")
            End If

            Dim objcmd As OleDbCommand = New OleDbCommand("select Bio,BioId from EmployeesBio where EmployeeId= " & EmployeeId & " and BioType='FingerPrint' and BioVersion=?")
            objcmd.Parameters.AddWithValue("@BioVersion", If(BioVersion, ""))
            objReader = DatabaseConnection.MyExecuteReader(objcmd)
            Do While objReader.Read()

                FP = FP + objReader("Bio") + ","
                FPID += CStr(objReader("BioId")) & ","
            Loop

        Catch ex As Exception
            objError.Message = ex.Message

        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' EmpId is concatenated as an integer. A null column value cannot convert to String and throws
    ''' into the Catch. EmpRFID is assigned first, so a null group leaves the new RFID already set.
    ''' </summary>
    Public Shared Sub GetEmpRFIDAndGroupByEmpId(ByVal EmpId As Integer, ByRef EmpRFID As String, ByRef EmpGroup As String, ByRef objError As ErrorObj)
        Dim objReader As OleDbDataReader

        Try
            DatabaseConnection.setupDB()
            Dim cmd As OleDbCommand = New OleDbCommand
            cmd.CommandText = "SELECT EmployeeRFIDNumber,EmployeeDeviceGroup from Employees where EmployeeId= " & EmpId
            objReader = DatabaseConnection.MyExecuteReader(cmd)
            If objReader.Read() Then
                EmpRFID = objReader("EmployeeRFIDNumber")
                EmpGroup = objReader("EmployeeDeviceGroup")
            End If

        Catch ex As Exception
            objError.Message = ex.Message

        Finally
            UnloadDB()
        End Try

    End Sub

    ''' <summary>
    ''' Fills name, company, department, designation and status from the first match. Both joins are
    ''' inner, so an employee lacking a matching company or department returns no row and
    ''' objEmployee is left untouched.
    ''' </summary>
    Public Shared Sub GetEmpDetailsByEmpDeviceCode(ByVal EmpDeviceCode As String, ByRef objEmployee As Employee, ByRef objError As ErrorObj)
        Dim objReader As OleDbDataReader

        Try
            DatabaseConnection.setupDB()
            Dim cmd As OleDbCommand = New OleDbCommand

            cmd.CommandText = "SELECT Employees.EmployeeName, Companies.CompanySName, Departments.DepartmentSname, Employees.Designation, Employees.Status FROM (Employees INNER JOIN Companies ON Employees.CompanyId = Companies.CompanyId) INNER JOIN Departments ON  Employees.DepartmentId = Departments.DepartmentId where EmployeeCodeInDevice= ?"
            cmd.Parameters.AddWithValue("@EmployeeCodeInDevice", If(EmpDeviceCode, ""))
            objReader = DatabaseConnection.MyExecuteReader(cmd)
            If objReader.Read() Then

                objEmployee.EmployeeName = objReader("EmployeeName")
                objEmployee.CompanySName = objReader("CompanySName")
                objEmployee.DepartmentSName = objReader("DepartmentSname")
                objEmployee.Designation = objReader("Designation")
                objEmployee.Status = objReader("Status")
            End If

        Catch ex As Exception
            objError.Message = ex.Message

        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Filters on EmployeeCodeInDevice. The inner join with EmployeesBio means an employee with no
    ''' bio rows yields nothing, and objDeviceUser stays unchanged. Only the first row is read and
    ''' the BioId and Bio columns are not used. Privilege is always set to "Normal User" when a row
    ''' is found.
    ''' </summary>
    Public Shared Sub GetEmpDetailsByEmpCode(ByVal EmpDeviceCode As String, ByRef objDeviceUser As DeviceUser, ByRef objError As ErrorObj)
        Dim objReader As OleDbDataReader

        Try
            DatabaseConnection.setupDB()
            Dim cmd As OleDbCommand = New OleDbCommand

            cmd.CommandText = "SELECT Employees.EmployeeCodeInDevice, Employees.EmployeeName, EmployeesBio.BioId, EmployeesBio.Bio FROM Employees INNER JOIN EmployeesBio ON Employees.EmployeeId = EmployeesBio.EmployeeId where EmployeeCodeInDevice= ?"
            cmd.Parameters.AddWithValue("@EmployeeCodeInDevice", If(EmpDeviceCode, ""))
            objReader = DatabaseConnection.MyExecuteReader(cmd)
            If objReader.Read() Then

                objDeviceUser.UserName = objReader("EmployeeName")
                objDeviceUser.UserPin = objReader("EmployeeCodeInDevice")
                objDeviceUser.Privilege = "Normal User"
            End If

        Catch ex As Exception
            objError.Message = ex.Message

        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Removes only the employee's FingerPrint rows; other BioType rows remain. objError is
    ''' replaced only when the delete throws, so on success it keeps whatever the caller passed,
    ''' possibly Nothing.
    ''' </summary>
    Public Shared Sub DeleteEmployeeFpByEmployeeId(ByVal EmployeeId As Integer, ByRef objError As ErrorObj)

        Try
            DatabaseConnection.setupDB()

            Dim objcmd As OleDbCommand = New OleDbCommand("Delete From EmployeesBio where EmployeeId= " & EmployeeId & " and BioType= 'FingerPrint'")
            DatabaseConnection.MyExecuteNonQuery(objcmd)
        Catch ex As Exception
            objError = New ErrorObj
            objError.Message = ex.Message

        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other methods here, this has no Try and calls neither setupDB nor UnloadDB.
    ''' Exceptions reach the caller, and connection setup and release depend on MyExecuteReader and
    ''' the caller. EmployeeId keeps its incoming value when no row matches.
    ''' </summary>
    Public Shared Sub GetEmployeeIdByEmployeeDeviceCode(ByVal EmployeeDeviceCode As String, ByRef EmployeeId As Integer)
        Dim cmd As OleDbCommand = New OleDbCommand("Select EmployeeId  From Employees where EmployeeCodeInDevice=?")
        cmd.Parameters.AddWithValue("@EmployeeCodeInDevice", If(EmployeeDeviceCode, ""))
        Dim objReader As OleDbDataReader = DatabaseConnection.MyExecuteReader(cmd)
        If objReader.Read Then
            EmployeeId = objReader("EmployeeId")
        End If
    End Sub

End Class
