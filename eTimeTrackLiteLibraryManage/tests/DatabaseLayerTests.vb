''' <summary>
''' The database layer: the vw_* texts, run through DatabaseConnection on a database made from the
''' shipped schema and upgraded to 6.6.
''' </summary>
Public Class DatabaseLayerTests

    ' The library's own OleDbCommand (Mono's System.Data has one too, so it is created by name).
    Private Shared Function Command(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        ' The command is built from the library's own assembly so it is the OleDbCommand type
        ' MyFill accepts; typed as Object, its CommandText and Parameters are reached by late
        ' binding.
        Dim cmd As Object = GetType(DatabaseConnection).Assembly.CreateInstance("System.Data.OleDb.OleDbCommand")
        cmd.CommandText = sql
        For Each value In values
            ' Every parameter is named "?", so values bind by their position in the SQL, in the
            ' order they were passed.
            cmd.Parameters.AddWithValue("?", value)
        Next
        Return cmd
    End Function

    Private Shared Function Fill(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Dim ds As New DataSet
        DatabaseConnection.MyFill(Command(sql, values), ds)
        ' Only the first table MyFill put into the DataSet is returned.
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
            ' Each view's SQL is read from the public shared field of DatabaseConnection with the
            ' view's name; a name with no such field makes GetField return Nothing and the test
            ' fails at GetValue.
            Dim text As String = GetType(DatabaseConnection).GetField(view.Key).GetValue(Nothing)
            ' Wrapping the view in "where 1=0" returns no rows but still the full column list, so
            ' only the view's columns are checked.
            Dim table As DataTable = Fill("select * from ( " & text & " ) a where 1=0")
            For Each column In view.Value.Split(","c)
                Assert.True(table.Columns.Contains(column), column & " missing from " & view.Key)
            Next
        Next
        ' Callers swap the log table for a month table.
        TestDatabase.Execute("create table DeviceLogs_3_2024 as select * from DeviceLogs where 1=0")
        ' The month table is a rowless copy of DeviceLogs, so this passes when the rewritten view
        ' text runs against it without an error.
        Fill("select * from ( " & DatabaseConnection.vw_DeviceLogList.Replace("DeviceLogs", "DeviceLogs_3_2024") & " ) a")
    End Sub
End Class
