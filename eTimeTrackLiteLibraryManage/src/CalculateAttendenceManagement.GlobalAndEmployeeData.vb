Imports System.Data.OleDb
Imports System.Management
Imports System.Text.RegularExpressions
Imports System.Exception
Imports System.Convert


Partial Public Class CalculateAttendenceManagement
    Inherits DatabaseConnection

    ''' <summary>
    ''' Builds the shared in-memory data used by the attendance calculation, but only when
    ''' GlobalDataSet is Nothing; a dataset that already exists is returned unchanged, so a caller
    ''' must pass Nothing to force a reload. FromDate and ToDate are spliced into the SQL date
    ''' literals as text, while FromDate1 and ToDate1 drive only the month loop that reads the
    ''' per-month log tables. FilterExpression is an SQL condition without a leading "where" or
    ''' "and"; an empty string means no filter.
    ''' </summary>
    Public Shared Sub LoadGlobalDataSet(ByRef GlobalDataSet As DataSet, ByVal FromDate As String, ByVal ToDate As String, ByVal FilterExpression As String, ByVal FromDate1 As DateTime, ByVal ToDate1 As DateTime)

        Dim sqlComm1 As OleDbCommand
        Dim dt As DataTable
        Dim Log_Table1_Get_Command As String

        'connecting to db
        If GlobalDataSet Is Nothing Then
            ' setupDB is called before any query here and UnloadDB(False) at the end of the block,
            ' so every MyTableFill call in this method runs between the two.
            setupDB()

            sqlComm1 = New OleDbCommand


            ' These names are the keys that LoadEmployeeDataSet and the calculation look tables up
            ' by, so renaming one here means renaming it there too.
            GlobalDataSet = New DataSet
            GlobalDataSet.Tables.Add("ShiftDetails")
            GlobalDataSet.Tables.Add("DeviceDetails")
            GlobalDataSet.Tables.Add("MasterSettings")

            GlobalDataSet.Tables.Add("Employee&CategoryDetails")
            GlobalDataSet.Tables.Add("LogRecords")
            GlobalDataSet.Tables.Add("HolidayDetails")
            GlobalDataSet.Tables.Add("LeaveEntriesDetails")
            GlobalDataSet.Tables.Add("SpecialEntriesDetails")
            GlobalDataSet.Tables.Add("AttendanceLogs")
            GlobalDataSet.Tables.Add("AttendanceUpdatedLogs")
            GlobalDataSet.Tables.Add("EmpShiftFromRosters")


            ' Shifts with ids 1, 3 and 4 are left out by id, and only rows with RecordStatus=1 are
            ' read.
            sqlComm1.CommandText = "select * from Shifts where ShiftId not in (1,3,4) and RecordStatus=1 "
            MyTableFill(sqlComm1, GlobalDataSet.Tables("ShiftDetails"))

            sqlComm1.CommandText = "select * from Devices "
            MyTableFill(sqlComm1, GlobalDataSet.Tables("DeviceDetails"))

            sqlComm1.CommandText = "select * from MasterSettings "
            MyTableFill(sqlComm1, GlobalDataSet.Tables("MasterSettings"))


            ' With an empty filter this text would end up as "where  and RecordStatus=1", so the
            ' next check rebuilds it with RecordStatus=1 alone.
            sqlComm1.CommandText = "select * from  ( " & vw_EmployeeAndCategoryDetails & " )  a  where " & FilterExpression & " and RecordStatus=1"

            If FilterExpression = "" Then
                sqlComm1.CommandText = "select * from  ( " & vw_EmployeeAndCategoryDetails & " )  a  where " & "RecordStatus=1"
            End If

            MyTableFill(sqlComm1, GlobalDataSet.Tables("Employee&CategoryDetails"))

            ' The upper bound is the day after ToDate at 23:59:59, so logs from up to two calendar
            ' days after ToDate are read; this lets a shift that starts on ToDate and ends after
            ' midnight still find its punches.
            sqlComm1.CommandText = "select * from  ( " & vw_LogRecords & " )  a where DeviceType='Attendance' and  LogDate >= #" & FromDate & " 00:00# and LogDate <= #" & DateAdd(DateInterval.Day, 1, CType(ToDate, Date)).ToString("yyyy-MM-dd") & " 23:59:59# "

            MyTableFill(sqlComm1, GlobalDataSet.Tables("LogRecords"))

            'Assigning primary keys to Logs datatable taking from datbase
            GlobalDataSet.Tables("LogRecords").PrimaryKey = New DataColumn() {GlobalDataSet.Tables("LogRecords").Columns("UserId"), GlobalDataSet.Tables("LogRecords").Columns("LogDate")}

            ' Month keys are compared as Year*12+Month so the loop can cross a year end. ToDate1
            ' is first pushed one day later to match the log query's end bound. For example,
            ' FromDate1 in month 1 and ToDate1 on the last day of month 3 of year Y become keys
            ' Y*12+1 through Y*12+4, so four months are read. ToDate1 is ByVal, so the change
            ' stays local.
            Dim MonthDate As DateTime = FromDate1
            ToDate1 = DateAdd(DateInterval.Day, 1, ToDate1)
            While MonthDate.Year * 12 + MonthDate.Month <= ToDate1.Year * 12 + ToDate1.Month
                'assigning log records from other tables
                Log_Table1_Get_Command = vw_LogRecords
                dt = New DataTable

                Dim logMonth As Integer = MonthDate.Month
                Dim logYear As Integer = MonthDate.Year
                Dim monthandyear As String = logMonth & "_" & logYear

                monthandyear = "DeviceLogs_" & monthandyear
                ' The month is not zero-padded, so month 1 of year Y gives the table name
                ' DeviceLogs_1_Y. Replace swaps every occurrence of "DeviceLogs" in the view text
                ' for that name.
                Log_Table1_Get_Command = Log_Table1_Get_Command.Replace("DeviceLogs", monthandyear)

                ' Same date bounds as the base log query, so each monthly table adds only punches
                ' that fall in the requested window.
                sqlComm1.CommandText = "select * from  ( " & Log_Table1_Get_Command & " )  a where DeviceType='Attendance' and  LogDate >= #" & FromDate & " 00:00# and LogDate <= #" & DateAdd(DateInterval.Day, 1, CType(ToDate, Date)).ToString("yyyy-MM-dd") & " 23:59:59# "
                'Populating Logs with other table data
                If GlobalDataSet.Tables("LogRecords").Rows.Count <= 0 Then
                    ' When the base table returned no rows, the month's rows are filled straight
                    ' into LogRecords and the UserId+LogDate key is set again. A month whose table
                    ' cannot be read raises an error that the empty Catch ignores, so that month
                    ' adds nothing and the loop moves on.
                    Try
                        MyTableFill(sqlComm1, GlobalDataSet.Tables("LogRecords"))
                        GlobalDataSet.Tables("LogRecords").PrimaryKey = New DataColumn() {GlobalDataSet.Tables("LogRecords").Columns("UserId"), GlobalDataSet.Tables("LogRecords").Columns("LogDate")}
                    Catch ex As Exception
                    End Try
                Else
                    ' Otherwise the month is read into a fresh table and each row is copied in
                    ' only when no row with the same UserId and LogDate exists yet, which keeps
                    ' the primary key unique when the base view and a monthly table hold the same
                    ' punch.
                    Try
                        MyTableFill(sqlComm1, dt)
                        For i = 0 To dt.DefaultView.Count - 1
                            ' Rows.Find inside GetDuplicateLogDetail depends on the UserId+LogDate
                            ' primary key set above; without a key, Find throws.
                            Dim Duplicateresult As DataRow = GetDuplicateLogDetail(dt.DefaultView(i)("LogDate"), GlobalDataSet.Tables("LogRecords"), dt.DefaultView(i)("UserId"))
                            If Duplicateresult Is Nothing Then

                                GlobalDataSet.Tables("LogRecords").ImportRow(dt.DefaultView(i).Row)
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                End If

                ' AddMonths keeps the day of month where it can. The loop compares only year and
                ' month, so the day has no effect on when it stops.
                MonthDate = MonthDate.AddMonths(1)
            End While

            ' Unlike logs and attendance rows, holidays are read only from FromDate to ToDate,
            ' with no extra day on either side.
            sqlComm1.CommandText = "select * from Holidays where HolidayDate  >= #" & FromDate & " # and HolidayDate  <= #" & ToDate & " # "
            MyTableFill(sqlComm1, GlobalDataSet.Tables("HolidayDetails"))

            ' DatewiseFilterExpressionwithFromDateAndTodate combines FilterExpression with the
            ' date range, so leave and special entries follow the same employee filter as the rest
            ' of the data.
            sqlComm1.CommandText = "select * from  ( " & vw_LeaveEntries & " )  a  where " & DatewiseFilterExpressionwithFromDateAndTodate(FilterExpression, FromDate, ToDate)
            MyTableFill(sqlComm1, GlobalDataSet.Tables("LeaveEntriesDetails"))

            sqlComm1.CommandText = "select * from  ( " & vw_SpecialEntries & " )  a  where " & DatewiseFilterExpressionwithFromDateAndTodate(FilterExpression, FromDate, ToDate)
            MyTableFill(sqlComm1, GlobalDataSet.Tables("SpecialEntriesDetails"))

            ' Attendance rows are read from one day before FromDate to one day after ToDate, so
            ' the calculation can see the days on either side of the range. Only the listed
            ' columns are read. An empty filter would leave a trailing "and", so the next check
            ' drops it.
            sqlComm1.CommandText = "select AttendanceLogId, OverTimeE,OutTime, ShiftId, EmployeeId, AttendanceDate,Absent,LateBy,WeeklyOff,Holiday,Present,IsOnLeave,Status,StatusCode  from  ( " & vw_AttendanceLogs & " )  a where AttendanceDate >= #" & DateAdd(DateInterval.Day, -1, CType(FromDate, Date)).ToString("yyyy-MM-dd") & "# and AttendanceDate <= #" & DateAdd(DateInterval.Day, 1, CType(ToDate, Date)).ToString("yyyy-MM-dd") & "# and " & FilterExpression
            If FilterExpression = "" Then
                sqlComm1.CommandText = "select AttendanceLogId, OverTimeE,OutTime, ShiftId, EmployeeId, AttendanceDate,Absent,LateBy,WeeklyOff,Holiday,Present,IsOnLeave,Status,StatusCode  from  ( " & vw_AttendanceLogs & " )  a where AttendanceDate >= #" & DateAdd(DateInterval.Day, -1, CType(FromDate, Date)).ToString("yyyy-MM-dd") & "# and AttendanceDate <= #" & DateAdd(DateInterval.Day, 1, CType(ToDate, Date)).ToString("yyyy-MM-dd") & "#  "
            End If
            MyTableFill(sqlComm1, GlobalDataSet.Tables("AttendanceLogs"))

            ' The updated-logs query is filtered by employee but not by shift, so any "ShiftId In
            ' (...)" clause is removed together with its joining "and". For example, "EmployeeId>0
            ' and ShiftId In (2,5)" becomes "EmployeeId>0", and "ShiftId In (2,5) and
            ' DepartmentId=3" becomes "DepartmentId=3".
            Dim FilterExpressiontemp As String = FilterExpression
            If (FilterExpressiontemp.Contains("ShiftId In")) Then
                Dim shiftRegex As New Regex("\s+and\s+ShiftId In\s*\([^)]*\)|ShiftId In\s*\([^)]*\)(\s+and\s+)?", RegexOptions.IgnoreCase)
                FilterExpressiontemp = shiftRegex.Replace(FilterExpressiontemp, "")
            End If

            ' If removing the shift clause leaves the filter empty, the next check rebuilds the
            ' query without the trailing "and".
            sqlComm1.CommandText = "select *  from  ( " & vw_AttendanceUpdatedLogs & " )  a where AttendanceDate >= #" & DateAdd(DateInterval.Day, -1, CType(FromDate, Date)).ToString("yyyy-MM-dd") & "# and AttendanceDate <= #" & DateAdd(DateInterval.Day, 1, CType(ToDate, Date)).ToString("yyyy-MM-dd") & "# and " & FilterExpressiontemp
            If FilterExpressiontemp = "" Then
                sqlComm1.CommandText = "select *  from  ( " & vw_AttendanceUpdatedLogs & " )  a where AttendanceDate >= #" & DateAdd(DateInterval.Day, -1, CType(FromDate, Date)).ToString("yyyy-MM-dd") & "# and AttendanceDate <= #" & DateAdd(DateInterval.Day, 1, CType(ToDate, Date)).ToString("yyyy-MM-dd") & "#  "
            End If
            MyTableFill(sqlComm1, GlobalDataSet.Tables("AttendanceUpdatedLogs"))

            'If FixedShift=False  then ShiftId will be fetched from database
            If Not CType(GlobalDataSet.Tables("MasterSettings").Rows(0)("IsFixedShift"), Boolean) Then
                ' Rows(0) of MasterSettings is read, so that table must hold at least one row. The
                ' four tables added in this block exist only when IsFixedShift is false, and code
                ' that reads them must check the same flag.
                sqlComm1.CommandText = "Select EmployeeId,ShiftId,FromDate,ToDate from  ( " & vw_EmployeeShiftDetails & " ) a where " & DatewiseFilterExpressionwithFromDateAndTodate(FilterExpression, FromDate, ToDate)
                GlobalDataSet.Tables.Add("EmployeeShift")
                MyTableFill(sqlComm1, GlobalDataSet.Tables("EmployeeShift"))

                ' "DepartmentId>0" stands in for FilterExpression here, so department shifts are
                ' loaded for every department, whatever employees were filtered.
                sqlComm1.CommandText = "Select DepartmentId,ShiftId,FromDate,ToDate,CompanyId from CompanyDepartmentShifts where " & DatewiseFilterExpressionwithFromDateAndTodate("DepartmentId>0", FromDate, ToDate)
                GlobalDataSet.Tables.Add("Departmentshift")
                MyTableFill(sqlComm1, GlobalDataSet.Tables("Departmentshift"))

                sqlComm1.CommandText = "Select * from  ShiftCalendarShifts  where ShiftDate  >= #" & DateAdd(DateInterval.Day, -1, CType(FromDate, Date)).ToString("yyyy-MM-dd") & " # and ShiftDate <= #" & DateAdd(DateInterval.Day, 1, CType(ToDate, Date)).ToString("yyyy-MM-dd") & "#"
                GlobalDataSet.Tables.Add("ShiftCalendershift")
                MyTableFill(sqlComm1, GlobalDataSet.Tables("ShiftCalendershift"))

                sqlComm1.CommandText = "Select * from  ShiftGroupShifts"
                GlobalDataSet.Tables.Add("ShiftGroupShifts")
                MyTableFill(sqlComm1, GlobalDataSet.Tables("ShiftGroupShifts"))

                ' These composite keys make a row unique per employee or department, shift and
                ' date range, so Rows.Find and Rows.Add reject a duplicate range.
                GlobalDataSet.Tables("EmployeeShift").PrimaryKey() = New DataColumn() {GlobalDataSet.Tables("EmployeeShift").Columns("EmployeeId"), GlobalDataSet.Tables("EmployeeShift").Columns("ShiftId"), GlobalDataSet.Tables("EmployeeShift").Columns("FromDate"), GlobalDataSet.Tables("EmployeeShift").Columns("ToDate")}
                GlobalDataSet.Tables("Departmentshift").PrimaryKey() = New DataColumn() {GlobalDataSet.Tables("Departmentshift").Columns("DepartmentId"), GlobalDataSet.Tables("Departmentshift").Columns("ShiftId"), GlobalDataSet.Tables("Departmentshift").Columns("FromDate"), GlobalDataSet.Tables("Departmentshift").Columns("ToDate")}
            End If

            ' Roster rows are loaded whatever IsFixedShift says, although LoadEmployeeDataSet
            ' copies them only when it is false.
            sqlComm1.CommandText = "Select * from  EmpShiftFromRosters  where ShiftDate  >= #" & DateAdd(DateInterval.Day, -1, CType(FromDate, Date)).ToString("yyyy-MM-dd") & " # and ShiftDate <= #" & DateAdd(DateInterval.Day, 1, CType(ToDate, Date)).ToString("yyyy-MM-dd") & "#"
            MyTableFill(sqlComm1, GlobalDataSet.Tables("EmpShiftFromRosters"))

            ' The keys are set after the tables are filled, so each fill must already produce
            ' unique key values; a duplicate makes the key assignment throw.
            GlobalDataSet.Tables("EmpShiftFromRosters").PrimaryKey() = New DataColumn() {GlobalDataSet.Tables("EmpShiftFromRosters").Columns("EmployeeId"), GlobalDataSet.Tables("EmpShiftFromRosters").Columns("ShiftId"), GlobalDataSet.Tables("EmpShiftFromRosters").Columns("ShiftDate")}
            GlobalDataSet.Tables("Employee&CategoryDetails").PrimaryKey() = New DataColumn() {GlobalDataSet.Tables("Employee&CategoryDetails").Columns("EmployeeId")}
            GlobalDataSet.Tables("AttendanceLogs").PrimaryKey() = New DataColumn() {GlobalDataSet.Tables("AttendanceLogs").Columns("EmployeeId"), GlobalDataSet.Tables("AttendanceLogs").Columns("AttendanceDate")}
            GlobalDataSet.Tables("LeaveEntriesDetails").PrimaryKey() = New DataColumn() {GlobalDataSet.Tables("LeaveEntriesDetails").Columns("EmployeeId"), GlobalDataSet.Tables("LeaveEntriesDetails").Columns("FromDate"), GlobalDataSet.Tables("LeaveEntriesDetails").Columns("ToDate")}
            GlobalDataSet.Tables("SpecialEntriesDetails").PrimaryKey() = New DataColumn() {GlobalDataSet.Tables("SpecialEntriesDetails").Columns("EmployeeId"), GlobalDataSet.Tables("SpecialEntriesDetails").Columns("FromDate"), GlobalDataSet.Tables("SpecialEntriesDetails").Columns("ToDate")}
            GlobalDataSet.Tables("AttendanceUpdatedLogs").PrimaryKey() = New DataColumn() {GlobalDataSet.Tables("AttendanceUpdatedLogs").Columns("EmployeeId"), GlobalDataSet.Tables("AttendanceUpdatedLogs").Columns("AttendanceDate")}

            UnloadDB(False)
        End If
    End Sub

    ''' <summary>
    ''' Looks up a log row by the LogRecords primary key. The values are passed in key order, UserId
    ''' then LogDate, and Nothing is returned when no row matches.
    ''' </summary>
    Public Shared Function GetDuplicateLogDetail(ByVal LogDate As String, ByVal dt_Logs As DataTable, ByVal UserId As String) As DataRow

        Return dt_Logs.Rows.Find(New Object() {UserId, LogDate})
    End Function

    ''' <summary>
    ''' Copies one employee's slice of the global data into EmployeeDataSet and returns that
    ''' employee's device code through EmployeeDeviceCode. GlobalDataset must already be filled by
    ''' LoadGlobalDataSet. EmployeeDataSet must be an existing dataset that does not yet hold tables
    ''' with these names, or Tables.Add throws.
    ''' </summary>
    Public Shared Sub LoadEmployeeDataSet(ByVal EmployeeId As Integer, ByVal GlobalDataset As DataSet, ByRef EmployeeDataSet As DataSet, ByRef EmployeeDeviceCode As String)

        Dim NewDataview As New DataView
        Dim NewDataTable As New DataTable
        Dim DeptId As String
        Dim CompanyId As String


        NewDataTable = New DataTable
        ' Rows(0) is read below, so the employee must be in the filtered employee table loaded
        ' into the global set, or the call throws.
        NewDataview = New DataView(GlobalDataset.Tables("Employee&CategoryDetails"), " EmployeeId = " & EmployeeId & " ", "", DataViewRowState.CurrentRows)
        NewDataTable = NewDataview.ToTable
        NewDataTable.TableName = "Employee&CategoryDetails"
        EmployeeDataSet.Tables.Add(NewDataTable)

        ' The device code links the employee to punches, because LogRecords is keyed by UserId and
        ' not by EmployeeId.
        EmployeeDeviceCode = EmployeeDataSet.Tables("Employee&CategoryDetails").Rows(0).Item("EmployeeCodeInDevice")
        DeptId = EmployeeDataSet.Tables("Employee&CategoryDetails").Rows(0).Item("DepartmentId")
        CompanyId = EmployeeDataSet.Tables("Employee&CategoryDetails").Rows(0).Item("CompanyId")

        ' Holidays are copied whole, with no employee filter.
        NewDataview = New DataView(GlobalDataset.Tables("HolidayDetails"), "", "", DataViewRowState.CurrentRows)
        NewDataTable = NewDataview.ToTable
        NewDataTable.TableName = "HolidayDetails"
        EmployeeDataSet.Tables.Add(NewDataTable)

        NewDataTable = New DataTable
        ' UserId is matched as a quoted string, so the device code must match it exactly as text.
        NewDataview = New DataView(GlobalDataset.Tables("LogRecords"), " UserId = '" & EmployeeDeviceCode & "'  ", "", DataViewRowState.CurrentRows)
        NewDataTable = NewDataview.ToTable
        NewDataTable.TableName = "LogRecords"
        EmployeeDataSet.Tables.Add(NewDataTable)

        NewDataTable = New DataTable
        NewDataview = New DataView(GlobalDataset.Tables("LeaveEntriesDetails"), " EmployeeId = " & EmployeeId & " ", "", DataViewRowState.CurrentRows)
        NewDataTable = NewDataview.ToTable
        NewDataTable.TableName = "LeaveEntriesDetails"
        EmployeeDataSet.Tables.Add(NewDataTable)

        NewDataTable = New DataTable
        NewDataview = New DataView(GlobalDataset.Tables("SpecialEntriesDetails"), " EmployeeId = " & EmployeeId & " ", "", DataViewRowState.CurrentRows)
        NewDataTable = NewDataview.ToTable
        NewDataTable.TableName = "SpecialEntriesDetails"
        EmployeeDataSet.Tables.Add(NewDataTable)

        NewDataTable = New DataTable
        NewDataview = New DataView(GlobalDataset.Tables("AttendanceLogs"), " EmployeeId = " & EmployeeId & " ", "", DataViewRowState.CurrentRows)
        NewDataTable = NewDataview.ToTable
        NewDataTable.TableName = "AttendanceLogs"
        EmployeeDataSet.Tables.Add(NewDataTable)

        ' The copies are made through DataView.ToTable, and the EmployeeId+AttendanceDate key is
        ' set here so Rows.Find works on the per-employee attendance table.
        EmployeeDataSet.Tables("AttendanceLogs").PrimaryKey() = New DataColumn() {EmployeeDataSet.Tables("AttendanceLogs").Columns("EmployeeId"), EmployeeDataSet.Tables("AttendanceLogs").Columns("AttendanceDate")}

        NewDataTable = New DataTable
        NewDataview = New DataView(GlobalDataset.Tables("AttendanceUpdatedLogs"), " EmployeeId = " & EmployeeId & " ", "", DataViewRowState.CurrentRows)
        NewDataTable = NewDataview.ToTable
        NewDataTable.TableName = "AttendanceUpdatedLogs"
        EmployeeDataSet.Tables.Add(NewDataTable)

        EmployeeDataSet.Tables("AttendanceUpdatedLogs").PrimaryKey() = New DataColumn() {EmployeeDataSet.Tables("AttendanceUpdatedLogs").Columns("EmployeeId"), EmployeeDataSet.Tables("AttendanceUpdatedLogs").Columns("AttendanceDate")}

        ' Same flag as in LoadGlobalDataSet, and it must still read false here, because the
        ' EmployeeShift and Departmentshift tables exist in the global set only in that case.
        If Not CType(GlobalDataset.Tables("MasterSettings").Rows(0)("IsFixedShift"), Boolean) Then
            NewDataTable = New DataTable
            NewDataview = New DataView(GlobalDataset.Tables("EmpShiftFromRosters"), " EmployeeId = " & EmployeeId, "", DataViewRowState.CurrentRows)
            NewDataTable = NewDataview.ToTable
            NewDataTable.TableName = "EmpShiftFromRosters"
            EmployeeDataSet.Tables.Add(NewDataTable)

            NewDataTable = New DataTable
            NewDataview = New DataView(GlobalDataset.Tables("EmployeeShift"), " EmployeeId = " & EmployeeId, "", DataViewRowState.CurrentRows)
            NewDataTable = NewDataview.ToTable
            NewDataTable.TableName = "EmployeeShift"
            EmployeeDataSet.Tables.Add(NewDataTable)

            NewDataTable = New DataTable
            ' Department shifts are narrowed to both the employee's company and department, using
            ' the values read from the employee row above.
            NewDataview = New DataView(GlobalDataset.Tables("Departmentshift"), " CompanyId = " & CompanyId & " and  DepartmentId = " & DeptId, "", DataViewRowState.CurrentRows)
            NewDataTable = NewDataview.ToTable
            NewDataTable.TableName = "Departmentshift"
            EmployeeDataSet.Tables.Add(NewDataTable)
        End If

    End Sub

End Class
