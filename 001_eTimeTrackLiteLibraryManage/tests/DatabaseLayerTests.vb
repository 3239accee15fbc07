''' <summary>
''' The database layer: the vw_* texts and the Jet SQL the library's statements use, run through
''' DatabaseConnection on a database made from the shipped schema and upgraded to 6.6.
''' </summary>
Public Class DatabaseLayerTests

    ' The library's own OleDbCommand (Mono's System.Data has one too, so it is created by name).
    Private Shared Function Command(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Dim cmd As Object = GetType(DatabaseConnection).Assembly.CreateInstance("System.Data.OleDb.OleDbCommand")
        cmd.CommandText = sql
        For Each value In values
            cmd.Parameters.AddWithValue("?", value)
        Next
        Return cmd
    End Function

    Private Shared Function Fill(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Dim ds As New DataSet
        DatabaseConnection.MyFill(Command(sql, values), ds)
        Return ds.Tables(0)
    End Function

    <Fact>
    Public Sub ViewsGiveTheColumnsTheirCallersRead()
        TestDatabase.CreateUpgraded()
        Dim needed As New Dictionary(Of String, String) From {
            {"vw_DeviceLogList", "EmployeeId,EmployeeName,EmployeeCodeInDevice,EmployeeCode,CompanySName,DepartmentSName,Location,CategorySName,EmployeesStatus,EmployementType,LogDate,DeviceId,Direction,CompanyId"},
            {"vw_DeviceLogList1", "DeviceLogId,UserId,LogDate"},
            {"vw_DevicelogsWorkcodeWise", "StringCode,NumericCode,LogDate,UserId,WorkCode"},
            {"vw_DevicelogsCanteenItemcodeWise", "StringCode,NumericCode,LogDate"},
            {"vw_LogRecords", "UserId,LogDate,DeviceId,Direction,DeviceSName,DeviceType"},
            {"vw_AttendanceLogs", "EmployeeId,AttendanceDate,Status,CompanyIsVisible,RecordStatus,EmployeesStatus,ShiftSName"},
            {"vw_AttendanceUpdatedLogs", "EmployeeId,AttendanceDate,AttendanceRemarks,AttendanceOverTime,OTPreserved"},
            {"vw_EmployeeAndCategoryDetails", "EmployeeId,EmployeeCodeInDevice,CategoryId,DOJ,DOR,HolidayGroup"},
            {"vw_EmployeeShiftDetails", "EmployeeId,ShiftId,FromDate,ToDate"},
            {"vw_LeaveEntries", "EmployeeId,FromDate,ToDate,LeaveTypeSName"},
            {"vw_SpecialEntries", "EmployeeId,FromDate,ToDate,BeginTime,EndTime"},
            {"vw_AccessCardDevices", "AccessCardName"},
            {"vw_DeviceCommands", "DeviceFName"},
            {"vw_DeviceOperationLogs", "DeviceFName"},
            {"vw_DeviceErrorMessages", "DeviceFName"},
            {"vw_VehicleLogs", "VehicleIntime,VehicleoutTime"},
            {"vw_Payslip", "StringCode,NumericCode"},
            {"vw_LoanDetails", "StringCode,NumericCode"},
            {"vw_Reimbursement", "StringCode,NumericCode"}}
        For Each view In needed
            Dim text As String = GetType(DatabaseConnection).GetField(view.Key).GetValue(Nothing)
            Dim table As DataTable = Fill("select * from ( " & text & " ) a where 1=0")
            For Each column In view.Value.Split(","c)
                Assert.True(table.Columns.Contains(column), column & " missing from " & view.Key)
            Next
        Next
        ' Callers swap the log table for a month table.
        TestDatabase.Execute("create table DeviceLogs_3_2024 as select * from DeviceLogs where 1=0")
        Fill("select * from ( " & DatabaseConnection.vw_DeviceLogList.Replace("DeviceLogs", "DeviceLogs_3_2024") & " ) a")
    End Sub

    <Fact>
    Public Sub JetDatesTopConcatenationAndBooleans()
        TestDatabase.CreateUpgraded()
        TestDatabase.Execute("insert into AttendanceLogs (AttendanceDate, EmployeeId) values ('2024-01-05 00:00:00', 1), ('2024-01-06 00:00:00', 1)")
        ' A #m/d/y# literal, a date parameter in another text form and a DateTime parameter meet the stored text.
        Assert.Equal(1, Fill("select * from AttendanceLogs where AttendanceDate = #01/05/2024#").Rows.Count)
        Assert.Equal(2, Fill("select * from AttendanceLogs where AttendanceDate >= ? and AttendanceDate <= ?", "2024-1-5", New Date(2024, 1, 6)).Rows.Count)
        ' TOP n in the same query block and in a subquery; columns keep their declared types with no row.
        Assert.Equal(1, Fill("select top 1 * from AttendanceLogs order by AttendanceDate desc").Rows.Count)
        Assert.Equal(2, Fill("select * from AttendanceLogs where AttendanceDate in (select top 2 AttendanceDate from AttendanceLogs)").Rows.Count)
        Dim dsEmpty As DataSet = Nothing
        CalculateAttendenceManagement.GetAttendanceLogEmptyTable(dsEmpty)
        Assert.Equal(0, dsEmpty.Tables(0).Rows.Count)
        Assert.Equal(GetType(Date), dsEmpty.Tables(0).Columns("AttendanceDate").DataType)
        ' + beside a string literal joins text; TRUE is Jet's -1; text compares ignore case.
        Assert.Equal("del_admin", Fill("select 'del_' + LoginName from Users where LoginName = 'ADMIN'").Rows(0)(0))
        Assert.Equal(1, Fill("select * from Users where IsAdmin = TRUE").Rows.Count)
    End Sub

    <Fact>
    Public Sub JetDefinitionsRunOnTheDatabase()
        TestDatabase.CreateUpgraded()
        DatabaseConnection.MyExecuteNonQuery(Command("CREATE TABLE T1 (Id AUTOINCREMENT PRIMARY KEY, Name Text(50), CONSTRAINT pk PRIMARY KEY (Name))"))
        DatabaseConnection.MyExecuteNonQuery(Command("ALTER TABLE T1 ADD Flag YesNo, Amount Number"))
        DatabaseConnection.MyExecuteNonQuery(Command("ALTER TABLE T1 ALTER COLUMN Name Text(100)"))
        DatabaseConnection.MyExecuteNonQuery(Command("insert into T1 (Name) values (?)", "a"))
        DatabaseConnection.MyExecuteNonQuery(Command("insert into T1 (Name, Flag) values (?, ?)", "b", True))
        Dim table As DataTable = Fill("select * from T1 order by Id")
        Assert.Equal(New Object() {1, "a", False, DBNull.Value}, table.Rows(0).ItemArray)
        Assert.Equal(2, table.Rows(1)("Id"))
        Assert.Equal(-1L, CLng(TestDatabase.Scalar("select Flag from T1 where Name = 'b'")))
        Dim err = Assert.ThrowsAny(Of Exception)(Sub() DatabaseConnection.MyExecuteNonQuery(Command("insert into T1 (Name) values ('A')")))
        Assert.Contains("UNIQUE CONSTRAINT", err.Message.ToUpper())
        DatabaseConnection.UnloadDB()
    End Sub
End Class
