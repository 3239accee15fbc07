Imports eTimeTrackLiteLibrary.DBase.DatabaseConnection

Imports System.Data.OleDb
Imports System.Collections

Imports System.Web.HttpUtility

Imports Microsoft.Win32
Imports System.Text.RegularExpressions
Imports eTimeTrackLiteLibrary.Data.Common
Imports eTimeTrackLiteLibrary.Data.Master
Imports System.Management
Imports eTimeTrackLiteLibrary.Utilities

Partial Public Class DeviceManagement
    Inherits DatabaseConnection

    ''' <summary>
    ''' Keeps a status history per device in DevicesStatus. The newest row is read first. If its
    ''' status differs, a new row stamped with the current local time is inserted; if it matches,
    ''' only that row's LastDeviceStatusOn moves; with no row at all, the first one is inserted.
    ''' Timestamps are written as yyyy-MM-dd HH:mm:ss text. objError must not be Nothing.
    ''' </summary>
    Public Shared Sub AddDeviceStatus(ByVal DeviceId As Integer, ByVal DeviceStatus As String, ByRef objError As ErrorObj)
        Try
            setupDB()
            Dim objSqlCommand As New OleDbCommand(" select * from DevicesStatus where DeviceId=" & DeviceId & " order by DeviceStatusId desc")

            Dim objSqlDataReader As OleDbDataReader = MyExecuteReader(objSqlCommand)
            If objSqlDataReader.Read Then
                ' Only the first row read is considered, which is the newest by the descending
                ' DeviceStatusId sort.
                If objSqlDataReader("DeviceStatus") <> DeviceStatus Then
                    Dim objSqlCommand1 As New OleDbCommand(" insert into DevicesStatus(DeviceId,DeviceStatus,LastDeviceStatusOn) values(" & DeviceId & ",?,'" & Now().ToString("yyyy-MM-dd HH:mm:ss") & "')")
                    objSqlCommand1.Parameters.AddWithValue("?", If(DeviceStatus, ""))
                    MyExecuteNonQuery(objSqlCommand1)
                    objSqlCommand1.Dispose()
                Else
                    ' Same status as last time: only the timestamp of that newest row is
                    ' refreshed, so repeated identical reports collapse into one row.
                    Dim objSqlCommand2 As New OleDbCommand(" Update DevicesStatus set LastDeviceStatusOn='" & Now().ToString("yyyy-MM-dd HH:mm:ss") & "' where DeviceStatusId=" & objSqlDataReader("DeviceStatusId"))
                    MyExecuteNonQuery(objSqlCommand2)
                    objSqlCommand2.Dispose()
                End If
            Else
                ' No history yet for this device, so its first status row is created.
                Dim objSqlCommand3 As New OleDbCommand(" insert into DevicesStatus(DeviceId,DeviceStatus,LastDeviceStatusOn) values(" & DeviceId & ",?,'" & Now().ToString("yyyy-MM-dd HH:mm:ss") & "')")
                objSqlCommand3.Parameters.AddWithValue("?", If(DeviceStatus, ""))
                MyExecuteNonQuery(objSqlCommand3)
                objSqlCommand3.Dispose()
            End If
            objSqlDataReader.Close()
            objSqlCommand.Dispose()
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Checks the device with ValidateDevice and returns its message before opening the database if
    ''' it is non-empty. Otherwise it inserts the device with TransactionStamp and OpStamp '0' and
    ''' LastPing '1900-01-01' as starting values, then reports the new id through LastAddedDeviceId.
    ''' Errors set objError.Message, and UnloadDB runs in Finally.
    ''' </summary>
    Public Shared Sub AddDevice(ByRef LastAddedDeviceId As Integer, ByVal objDevice As Device, ByRef objError As ErrorObj)
        Try
            objError.Message = ValidateDevice(objDevice)
            If Not objError.Message = "" Then Exit Sub

            setupDB()
            ' Binding is positional: the first nine values fill the first nine ?, and the four
            ' after the fixed literals fill DeviceType, TimeZone, DeviceLocation and TimeOut, so
            ' the AddWithValue order below must follow this list. DownLoadType is written into the
            ' text as a number.
            Dim objSqlCommand As New OleDbCommand("Insert into Devices(DeviceFName,DeviceSName,SerialNumber,DeviceDirection,ConnectionType,IpAddress,BaudRate,ComPort,CommKey,TransactionStamp,OpStamp,LastPing,DeviceType,DownLoadType,TimeZone,DeviceLocation,TimeOut) values(?,?,?,?,?,?,?,?,?,'0','0','1900-01-01',?," & objDevice.DownLoadType & ",?,?,?)")
            With objSqlCommand.Parameters
                .AddWithValue("?", If(objDevice.DeviceFName, ""))
                .AddWithValue("?", If(objDevice.DeviceSName, ""))
                .AddWithValue("?", If(objDevice.SerialNumber, ""))
                .AddWithValue("?", If(objDevice.DeviceDirection, ""))
                .AddWithValue("?", If(objDevice.ConnectionType, ""))
                .AddWithValue("?", If(objDevice.IpAddress, ""))
                .AddWithValue("?", If(objDevice.BaudRate, ""))
                .AddWithValue("?", If(objDevice.ComPort, ""))
                .AddWithValue("?", If(objDevice.CommKey, ""))
                .AddWithValue("?", If(objDevice.DeviceType, ""))
                .AddWithValue("?", If(objDevice.TimeZone, ""))
                .AddWithValue("?", If(objDevice.DeviceLocation, ""))
                .AddWithValue("?", If(objDevice.TimeOut, ""))
            End With
            MyExecuteNonQuery(objSqlCommand)

            'retreiving the last added device id.

            Dim objSqlCommand1 As New OleDbCommand("Select max(DeviceId) From Devices")
            ' The id is read as the largest DeviceId; if no row comes back, LastAddedDeviceId
            ' keeps the caller's value.
            Dim objSqlDataReader As OleDbDataReader = MyExecuteReader(objSqlCommand1)
            If objSqlDataReader.Read Then
                LastAddedDeviceId = CInt(objSqlDataReader(0))
            End If
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Stores one biometric template for the active employee whose EmployeeCodeInDevice matches. If
    ''' no such employee exists, one is first created with fixed defaults through
    ''' EmployeeManagement.AddEmployee. The password, RFID number and group are then overwritten.
    ''' Finally the EmployeesBio row keyed by employee, BioType, BioVersion and BioId is updated or
    ''' inserted. Face templates are stored encrypted; other types are stored as given.
    ''' </summary>
    Public Shared Sub AddEmployeeBio(ByVal objEmployeeBio As EmployeeBio, ByVal Password As String, ByVal RFIDCardNumber As String, ByRef EmployeeName As String, ByRef objError As ErrorObj)
        Try
            setupDB()
            'checking with EmployeeCodeInDevice for checking emp exists or not.
            Dim objSqlCommand As New OleDbCommand("select EmployeeId,EmployeeName from Employees Where EmployeeCodeInDevice=? and RecordStatus=1")
            objSqlCommand.Parameters.AddWithValue("?", If(objEmployeeBio.EmployeeCodeInDevice, ""))

            Dim objSqlDataReader As OleDbDataReader = MyExecuteReader(objSqlCommand)
            If objSqlDataReader.Read Then
                'if emp exists then assign employeeid and name.
                objEmployeeBio.EmployeeId = CInt(objSqlDataReader("EmployeeId"))
                ' EmployeeName is set only on this path; for a newly created employee the caller's
                ' value is left as passed.
                EmployeeName = objSqlDataReader("EmployeeName")
            Else
                'add employee into database.
                Dim objEmployee As New Employee
                Dim objErrorObj As New ErrorObj
                ' The created employee gets company, department and category 1, and its code, name
                ' and device code all equal the device code.
                objEmployee.CompanyId = 1
                objEmployee.DepartmentId = 1
                objEmployee.CategoryId = 1
                objEmployee.Designation = ""
                objEmployee.EmployementType = "Permanent"
                objEmployee.Status = "Working"
                objEmployee.EmployeeCode = objEmployeeBio.EmployeeCodeInDevice
                objEmployee.EmployeeName = objEmployeeBio.EmployeeCodeInDevice
                objEmployee.DeviceCode = objEmployeeBio.EmployeeCodeInDevice
                objEmployee.Gender = "Male"
                objEmployee.DOJ = "1900-01-01"
                objEmployee.DOC = "1900-01-01"
                objEmployee.DOR = "3000-01-01"
                EmployeeManagement.AddEmployee(objEmployee, objErrorObj)
                ' If creation fails, the method returns before any password, card, group or
                ' template is written; Finally still unloads the connection.
                If objErrorObj.Message <> "" Then
                    objError.Message = objErrorObj.Message
                    Exit Sub
                End If
                setupDB()
                ' The created employee's id is taken as the largest active EmployeeId.
                Dim objSqlCommand1 As New OleDbCommand("Select max(EmployeeId) From Employees where  RecordStatus=1")
                objSqlDataReader = MyExecuteReader(objSqlCommand1)
                If objSqlDataReader.Read Then
                    objEmployeeBio.EmployeeId = objSqlDataReader(0)
                End If
            End If

            'updating password
            Dim objSqlCommand2 As New OleDbCommand("update Employees set EmployeeDevicePassword=? where EmployeeId=" & objEmployeeBio.EmployeeId & "  and RecordStatus=1")
            objSqlCommand2.Parameters.AddWithValue("?", If(Password, ""))
            MyExecuteNonQuery(objSqlCommand2)

            'updating rfid card number
            Dim objSqlCommand3 As New OleDbCommand("update Employees set EmployeeRFIDNumber=? where EmployeeId=" & objEmployeeBio.EmployeeId & "   and RecordStatus=1")
            objSqlCommand3.Parameters.AddWithValue("?", If(RFIDCardNumber, ""))
            MyExecuteNonQuery(objSqlCommand3)

            'updating Group
            Dim objSqlCommand4 As New OleDbCommand("update Employees set EmployeeDeviceGroup=" & objEmployeeBio.Group & " where EmployeeId=" & objEmployeeBio.EmployeeId & "   and RecordStatus=1")
            ' Group is placed into the SQL unquoted, so it has to be numeric text for this update
            ' to run.
            MyExecuteNonQuery(objSqlCommand4)

            ' The existence check uses the same four keys as the update below, so a resubmitted
            ' template replaces the stored one instead of adding a second row.
            Dim objSqlCommand5 As New OleDbCommand("select 1 from EmployeesBio where EmployeeId= " & objEmployeeBio.EmployeeId & " and BioType=? and BioVersion=? and BioId=" & objEmployeeBio.BioId)
            objSqlCommand5.Parameters.AddWithValue("?", If(objEmployeeBio.BioType, ""))
            objSqlCommand5.Parameters.AddWithValue("?", If(objEmployeeBio.BioVersion, ""))
            Dim objSqlDataReader2 As OleDbDataReader = MyExecuteReader(objSqlCommand5)
            Dim Bio As String = ""
            ' Only BioType "Face" is encrypted with Encryption64 before storage;
            ' GetEmployeeBioDetailsByEmployeeId later returns the stored form unchanged.
            If objEmployeeBio.BioType = "Face" Then
                Dim objEncryption64 As New Encryption64()
                Bio = objEncryption64.Encrypt(objEmployeeBio.Bio, "<ENCRYPTION_KEY>")
            Else
                Bio = objEmployeeBio.Bio
            End If
            If objSqlDataReader2.Read Then
                'Updating employeesbio.
                Dim objSqlCommand6 As New OleDbCommand("Update EmployeesBio set Bio=? where EmployeeId=" & objEmployeeBio.EmployeeId & " and BioId=" & objEmployeeBio.BioId & " and BioType=? and BioVersion=?")
                objSqlCommand6.Parameters.AddWithValue("?", If(Bio, ""))
                objSqlCommand6.Parameters.AddWithValue("?", If(objEmployeeBio.BioType, ""))
                objSqlCommand6.Parameters.AddWithValue("?", If(objEmployeeBio.BioVersion, ""))
                MyExecuteNonQuery(objSqlCommand6)
            Else
                'Inserting Employeebio
                Dim objSqlCommand6 As New OleDbCommand
                ' Here the binding order is BioType, BioVersion, Bio, following the insert's value
                ' list.
                objSqlCommand6.CommandText = "Insert into EmployeesBio(EmployeeId,BioType,BioVersion,BioId,Bio) values(" & objEmployeeBio.EmployeeId & ",?,?," & objEmployeeBio.BioId & ",?)"
                objSqlCommand6.Parameters.AddWithValue("?", If(objEmployeeBio.BioType, ""))
                objSqlCommand6.Parameters.AddWithValue("?", If(objEmployeeBio.BioVersion, ""))
                objSqlCommand6.Parameters.AddWithValue("?", If(Bio, ""))
                MyExecuteNonQuery(objSqlCommand6)
            End If
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Sets one device's IpAddress; Nothing is stored as an empty string.
    ''' </summary>
    Public Shared Sub UpdateDeviceIpAddressById(ByVal IpAddress As String, ByVal DeviceId As Integer, ByRef objErrorObj As ErrorObj)
        Try
            setupDB()
            Dim objSqlCommand As New OleDbCommand("Update Devices set IpAddress=? where DeviceId=" & DeviceId)
            objSqlCommand.Parameters.AddWithValue("?", If(IpAddress, ""))
            MyExecuteNonQuery(objSqlCommand)
        Catch ex As Exception
            objErrorObj.Message = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Validates the device, then rewrites the Direction of all its existing logs before updating
    ''' the Devices row itself. The logs are updated in DeviceLogs and in every table whose name
    ''' contains DeviceLogs_. An "inout" device copies each log's C1 value, while the other
    ''' directions write one constant. A validation message stops the method before the database is
    ''' touched.
    ''' </summary>
    Public Shared Sub UpdateDeviceById(ByVal objDevice As Device, ByRef objErrorObj As ErrorObj)
        Try

            objErrorObj.Message = ValidateDevice(objDevice)
            If Not objErrorObj.Message = "" Then Exit Sub

            setupDB()
            Dim RdrLable As String
            ' Maps the device direction to the value written into its logs: "in" and "out"
            ' unchanged, "altinout" empty, and "inout" the "-" marker that selects copying from
            ' C1. Any other value leaves RdrLable Nothing, which concatenates as an empty string,
            ' so those logs get an empty Direction.
            Select Case objDevice.DeviceDirection
                Case "in"
                    RdrLable = "in"
                Case "out"
                    RdrLable = "out"
                Case "altinout"
                    RdrLable = ""
                Case "inout"
                    RdrLable = "-"
            End Select

            If RdrLable = "-" Then

                ' For "inout", each log row's Direction is copied from its own C1 column rather
                ' than set to one constant.
                Dim objSqlCommand5 As New OleDbCommand("Update DeviceLogs set Direction = C1 where DeviceId=" & objDevice.DeviceId)
                MyExecuteNonQuery(objSqlCommand5)

                Dim objRestrictions() As String = {Nothing, Nothing, Nothing, "TABLE"}
                Dim objTableSchema As DataTable = objOLEConnection.GetSchema("tables", objRestrictions)
                Dim objFilteredTableSchema As New DataView
                ' In a DataView filter the underscore is not a wildcard, so this keeps every table
                ' whose name contains "DeviceLogs_". The plain DeviceLogs table does not match and
                ' is updated separately above.
                objFilteredTableSchema = New DataView(objTableSchema, "TABLE_NAME like  '%DeviceLogs_%'", "", DataViewRowState.CurrentRows)

                For tI As Integer = 0 To objFilteredTableSchema.ToTable().Rows.Count - 1
                    objSqlCommand5 = New OleDbCommand("Update " & objFilteredTableSchema.ToTable().Rows(tI)("TABLE_NAME") & " set Direction = C1 where DeviceId=" & objDevice.DeviceId)
                    MyExecuteNonQuery(objSqlCommand5)
                Next

            Else
                Dim objSqlCommand5 As New OleDbCommand("Update DeviceLogs set Direction = '" & RdrLable & "' where DeviceId=" & objDevice.DeviceId)
                MyExecuteNonQuery(objSqlCommand5)

                Dim objRestrictions() As String = {Nothing, Nothing, Nothing, "TABLE"}
                Dim objTableSchema As DataTable = objOLEConnection.GetSchema("tables", objRestrictions)
                Dim objFilteredTableSchema As New DataView
                objFilteredTableSchema = New DataView(objTableSchema, "TABLE_NAME like  '%DeviceLogs_%'", "", DataViewRowState.CurrentRows)

                For tI As Integer = 0 To objFilteredTableSchema.ToTable().Rows.Count - 1

                    objSqlCommand5 = New OleDbCommand("Update " & objFilteredTableSchema.ToTable().Rows(tI)("TABLE_NAME") & "  set Direction = '" & RdrLable & "' where DeviceId=" & objDevice.DeviceId)
                    MyExecuteNonQuery(objSqlCommand5)
                Next

            End If

            ' The thirteen values bind in the order of the SET list; DeviceId is written into the
            ' text.
            Dim objSqlCommand As New OleDbCommand("Update Devices set DeviceFName=?,DeviceSName=?,SerialNumber=?,DeviceDirection=?,ConnectionType=?,IpAddress=?,BaudRate=?,ComPort=?, CommKey=?, DeviceType=?,TimeZone=?,DeviceLocation=?,TimeOut=? where DeviceId= " & objDevice.DeviceId)
            With objSqlCommand.Parameters
                .AddWithValue("?", If(objDevice.DeviceFName, ""))
                .AddWithValue("?", If(objDevice.DeviceSName, ""))
                .AddWithValue("?", If(objDevice.SerialNumber, ""))
                .AddWithValue("?", If(objDevice.DeviceDirection, ""))
                .AddWithValue("?", If(objDevice.ConnectionType, ""))
                .AddWithValue("?", If(objDevice.IpAddress, ""))
                .AddWithValue("?", If(objDevice.BaudRate, ""))
                .AddWithValue("?", If(objDevice.ComPort, ""))
                .AddWithValue("?", If(objDevice.CommKey, ""))
                .AddWithValue("?", If(objDevice.DeviceType, ""))
                .AddWithValue("?", If(objDevice.TimeZone, ""))
                .AddWithValue("?", If(objDevice.DeviceLocation, ""))
                .AddWithValue("?", If(objDevice.TimeOut, ""))
            End With
            MyExecuteNonQuery(objSqlCommand)
        Catch ex As Exception
            objErrorObj.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Stores IsChecked in the C1 column of the Devices row; Nothing is stored as an empty string.
    ''' </summary>
    Public Shared Sub UpdateDeviceCheckStateById(ByVal IsChecked As String, ByVal DeviceId As Integer, ByRef objErrorObj As ErrorObj)
        Try
            setupDB()
            Dim objSqlCommand As New OleDbCommand("Update Devices set C1=? where DeviceId= " & DeviceId)
            objSqlCommand.Parameters.AddWithValue("?", If(IsChecked, ""))
            MyExecuteNonQuery(objSqlCommand)
        Catch ex As Exception
            objErrorObj.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes a device only when no log row references it, either in DeviceLogs or in any table
    ''' whose name contains DeviceLogs_. Otherwise it sets "Log records exists for this device." and
    ''' returns without deleting. On success Message is empty. Any exception replaces the caller's
    ''' objError with a new one carrying the message.
    ''' </summary>
    Public Shared Sub DeleteDeviceById(ByVal DeviceId As Integer, ByRef objError As ErrorObj)
        Dim Exists As Boolean
        Try
            setupDB()
            Dim objSqlCommand1 As New OleDbCommand
            objSqlCommand1.CommandText = "Select 1 from DeviceLogs where DeviceId= " & DeviceId
            Dim objSqlDataReader1 As OleDbDataReader = MyExecuteReader(objSqlCommand1)
            ' Any row in DeviceLogs refuses the delete; Exit Sub inside Try still runs Finally, so
            ' UnloadDB is called.
            If objSqlDataReader1.HasRows Then
                objError.Message = "Log records exists for this device."
                Exit Sub
            End If
            objSqlDataReader1.Close()
            Dim objRestrictions() As String = {Nothing, Nothing, Nothing, "TABLE"}
            Dim objTableSchema As DataTable = objOLEConnection.GetSchema("tables", objRestrictions)
            Dim objFilteredTableSchema As New DataView
            objFilteredTableSchema = New DataView(objTableSchema, "TABLE_NAME like  '%DeviceLogs_%'", "", DataViewRowState.CurrentRows)

            ' Each monthly log table is checked in turn, and the first one holding rows for the
            ' device stops the loop with the same message.
            For tI As Integer = 0 To objFilteredTableSchema.ToTable().Rows.Count - 1

                Exists = False
                objSqlCommand1.CommandText = "Select count(1) from " & objFilteredTableSchema.ToTable().Rows(tI)("TABLE_NAME") & " where DeviceId= " & DeviceId
                ' MyExecuteScalar hands the count back through Exists; when it comes back True the
                ' delete is refused.
                MyExecuteScalar(objSqlCommand1, Exists)
                If Exists = True Then
                    objError.Message = "Log records exists for this device."
                    Exit Sub
                End If
            Next

            ' Message is cleared only after every table has been checked, just before the delete
            ' itself runs.
            objError.Message = ""
            objSqlCommand1.CommandText = "Delete from Devices where DeviceId= " & DeviceId
            MyExecuteNonQuery(objSqlCommand1)
        Catch ex As Exception
            objError = New ErrorObj
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try

    End Sub
    ''' <summary>
    ''' Checks the card number with ValidateEmpRFID and stops on a non-empty message before touching
    ''' the database. Unlike the updates in AddEmployeeBio, this one has no RecordStatus condition.
    ''' </summary>
    Public Shared Sub UpdateEmployeeRFIDById(ByVal EmployeeId As Integer, ByVal RFID As String, ByRef objErrorObj As ErrorObj)
        Try

            objErrorObj.Message = ValidateEmpRFID(RFID)
            If Not objErrorObj.Message = "" Then Exit Sub

            setupDB()
            Dim objSqlCommand As New OleDbCommand("Update Employees set EmployeeRFIDNumber=? where EmployeeId=" & EmployeeId & "")
            objSqlCommand.Parameters.AddWithValue("?", If(RFID, ""))
            MyExecuteNonQuery(objSqlCommand)
        Catch ex As Exception
            objErrorObj.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub
    ''' <summary>
    ''' Group goes through the same ValidateEmpRFID check as card numbers and is then bound as a
    ''' parameter.
    ''' </summary>
    Public Shared Sub UpdateEmployeeGroupById(ByVal EmployeeId As Integer, ByVal Group As String, ByRef objErrorObj As ErrorObj)
        Try

            objErrorObj.Message = ValidateEmpRFID(Group)
            If Not objErrorObj.Message = "" Then Exit Sub

            setupDB()
            Dim objSqlCommand As New OleDbCommand("Update Employees set EmployeeDeviceGroup=? where EmployeeId=" & EmployeeId & "")
            objSqlCommand.Parameters.AddWithValue("?", If(Group, ""))
            MyExecuteNonQuery(objSqlCommand)
        Catch ex As Exception
            objErrorObj.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub
    ''' <summary>
    ''' Lists employees with Status 'Working' and RecordStatus 1 who have at least one EmployeesBio
    ''' row, along with company and department short names. The inner join gives one row per
    ''' template, and distinct collapses them to one per employee.
    ''' </summary>
    Public Shared Sub GetEmployeeBioDetails(ByRef objdataview As DataView, ByRef objError As ErrorObj)
        Try
            setupDB()
            Dim objSqlCommand As New OleDbCommand
            objSqlCommand.CommandText = "SELECT distinct Employees.EmployeeId ,Employees.EmployeeCodeInDevice, Employees.EmployeeName, Employees.EmployeeCode,Employees.EmployeeRFIDNumber,Employees.EmployeeDevicePassword,Employees.EmployeeDeviceGroup, Companies.CompanySName, Departments.DepartmentSName FROM ((EmployeesBio INNER JOIN Employees ON EmployeesBio.EmployeeId = Employees.EmployeeId) INNER JOIN Companies ON Employees.CompanyId = Companies.CompanyId) INNER JOIN Departments ON Employees.DepartmentId = Departments.DepartmentId where Status='Working' and Employees.RecordStatus=1"
            Dim objDataSet As New DataSet
            MyFill(objSqlCommand, objDataSet)
            objdataview = objDataSet.Tables(0).DefaultView
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub
    ''' <summary>
    ''' Appends one EmployeeBio per stored template of the employee to objArraylist without clearing
    ''' it first. Bio comes back as stored, so Face templates are still encrypted.
    ''' </summary>
    Public Shared Sub GetEmployeeBioDetailsByEmployeeId(ByRef objArraylist As ArrayList, ByVal EmployeeId As Integer, ByRef objError As ErrorObj)
        Try
            setupDB()
            Dim objSqlCommand As New OleDbCommand
            objSqlCommand.CommandText = "select * from  EmployeesBio where EmployeeId=" & EmployeeId
            Dim objSqlDataReader = MyExecuteReader(objSqlCommand)
            Dim objEmployeeBio As EmployeeBio
            Do While objSqlDataReader.Read
                objEmployeeBio = New EmployeeBio
                objEmployeeBio.Bio = objSqlDataReader("Bio")
                objEmployeeBio.BioId = objSqlDataReader("BioId")
                objEmployeeBio.BioType = objSqlDataReader("BioType")
                objEmployeeBio.BioVersion = objSqlDataReader("BioVersion")
                objArraylist.Add(objEmployeeBio)
            Loop
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub
    ''' <summary>
    ''' Lists devices with DownLoadType 1, always leaving out DeviceId 1 and 2; a non-empty
    ''' FilterExpression is appended after "and" as raw SQL.
    ''' </summary>
    Public Shared Sub GetDeviceDetails(ByRef objdataview As DataView, ByRef objError As ErrorObj, Optional ByVal FilterExpression As String = "")
        Try
            setupDB()
            Dim objSqlCommand As New OleDbCommand
            If Not FilterExpression = "" Then
                objSqlCommand.CommandText = "Select * From Devices where DeviceId not in (1,2) and DownLoadType=1 and " & FilterExpression
            Else
                objSqlCommand.CommandText = "Select * From Devices where DeviceId not in (1,2) and DownLoadType=1"
            End If

            Dim objDataSet As New DataSet
            MyFill(objSqlCommand, objDataSet)
            objdataview = objDataSet.Tables(0).DefaultView
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub

End Class
