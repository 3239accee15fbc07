Imports System.Data.OleDb
Imports eTimeTrackLiteLibrary
''' <summary>
''' Reads report data for attendance, device punches, canteen, leave, outdoor duty, shift schedules,
''' vehicles, pay slips, loans and reimbursements, and stores per-report custom field lists. Most
''' queries wrap an inherited view's SQL as "( view ) a" and append the caller's filter text, so
''' filters must use the view's column names. Results go into caller-supplied or newly created
''' DataSets through the inherited MyFill and MyTableFill helpers, with setupDB called first and, in
''' most methods, UnloadDB(False) in a Finally block. Exceptions are not rethrown; their text is
''' written to the ErrorObj argument, so callers must check its Message. The device-log methods
''' merge rows from month-suffixed log tables into one table keyed on UserId and LogDate.
''' </summary>
Public Class ReportManagement
    Inherits DatabaseConnection


    ''' <summary>
    ''' Builds a new DataSet and assigns it to the ByRef argument, so any DataSet the caller passed
    ''' in is not filled. Rows are ordered newest AttendanceDate first, then by StringCode and
    ''' NumericCode within a day.
    ''' </summary>
    Public Shared Sub LoadReportData(ByVal FilterExpression As String, ByRef varErrorObj As Data.Common.ErrorObj, ByRef SourceDataSet As DataSet)
        Try
            setupDB()
            Dim m_OleDbCommand As New OleDbCommand
             m_OleDbCommand.CommandText = "SELECT AttendanceLogId, AttendanceDate, EmployeeId, InTime, InDeviceId, OutTime, OutDeviceId, Duration, LateBy, EarlyBy, IsOnLeave, LeaveType, LeaveDuration, WeeklyOff, Holiday, LeaveRemarks, PunchRecords, ShiftId, Present, Absent, Status, StatusCode,P1Status,P2Status,P3Status, LeaveRemarks, PunchRecords,  StatusCode, IsonSpecialOff, SpecialOffType, SpecialOffRemark, SpecialOffDuration, OverTime, EmployeeName, EmployeeCode, CompanyId, CompanySName, CompanyAddress, CategoryId, CategorySName, DepartmentId, DepartmentSName, Designation, EmployementType, CompanyIsVisible, ShiftFName, ShiftSName, BeginTime, EndTime,DOB,Gender, Break1BeginTime,Break1EndTime, StringCode, NumericCode, ShiftDuration, PermanentAddress, RecordStatus ,MissedOutPunch,Remarks,ShiftSName,ContactNo,Break1Duration,Break2Duration,IsPartialDayApplicable,PartialDay,PartialDayBeginTime,PartialDayEndTime,InDeviceId,OutDeviceId,LeaveTypeId " _
                                      & " FROM  ( " & vw_AttendanceLogs & " )  a  where " & FilterExpression & " order by AttendanceDate desc,StringCode,NumericCode "
            SourceDataSet = New DataSet
            MyFill(m_OleDbCommand, SourceDataSet)
        Catch ex As Exception
            ' On failure the argument may be left holding the new, empty DataSet, so the caller
            ' should test varErrorObj.Message and not the row count.
            varErrorObj.Message = ex.Message
        End Try
    End Sub

    Public Shared Sub LoadReportDataForMatrix(ByVal FilterExpression As String, ByRef varErrorObj As Data.Common.ErrorObj, ByRef SourceDataSet As DataSet)
        Try
            setupDB()
            Dim m_OleDbCommand As New OleDbCommand
             ' Selects only the columns a per-day matrix needs. There is no order by clause, so
             ' the caller must sort if the layout depends on date or employee order.
             m_OleDbCommand.CommandText = "SELECT AttendanceDate, Duration, Present, Absent,  Status, StatusCode, OverTime, LateBy, EarlyBy , IsOnLeave, LeaveType, LeaveDuration, WeeklyOff, Holiday, EmployeeName, EmployeeCode,EmployementType, EmployeeId,CompanySName,DepartmentSName" _
                & " FROM  ( " & vw_AttendanceLogs & " )  a  where " & FilterExpression
            SourceDataSet = New DataSet
            MyFill(m_OleDbCommand, SourceDataSet)
        Catch ex As Exception
            varErrorObj.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub
    ''' <summary>
    ''' Loads punch logs from the unsuffixed view, then adds the matching rows from each month table
    ''' between strFromDate and strToDate. AscDesc is appended straight after the column names, so
    ''' it needs its leading space: " desc" gives "StringCode desc", while "desc" would give
    ''' "StringCodedesc".
    ''' </summary>
    Public Shared Sub GetEmployeeLogDetailsByDatasset(ByRef SourceDataSet As DataSet, ByVal FilterExperession As String, ByRef objError As eTimeTrackLiteLibrary.Data.Common.ErrorObj, ByVal strFromDate As String, ByVal strToDate As String, Optional ByVal AscDesc As String = " asc")
        Try
            Dim m_OleDbCommand As OleDbCommand
            Dim str_TableName As String
            Dim Fromdate As DateTime
            Dim dt_table As DataTable
            Dim month, year, i As Integer
            Dim TableSuffix As String
            Dim ex As Exception
            Dim dv_Logs As DataView
            Dim dr_Log As DataRow

            setupDB()
            m_OleDbCommand = New OleDbCommand
             m_OleDbCommand.CommandText = "select * from " & _
                                       " ( " & vw_DeviceLogList & " )  a  where " & FilterExperession & " order by StringCode" & AscDesc & " ,NumericCode " & AscDesc & ",LogDate Desc"
            MyFill(m_OleDbCommand, SourceDataSet)
            ' The two-column key lets GetDuplicateLogDetail find an existing UserId and LogDate
            ' pair. If the first query returns the same pair twice, setting the key throws, and
            ' the outer Catch records the message.
            SourceDataSet.Tables(0).PrimaryKey = New DataColumn() {SourceDataSet.Tables(0).Columns("UserId"), SourceDataSet.Tables(0).Columns("LogDate")}
            Fromdate = CDate(strFromDate)
            ' Compares months as Year*12+Month so day numbers are ignored. For example, from month
            ' 11 of year Y to month 2 of year Y+1 gives Y*12+11 up to Y*12+14, which is four
            ' passes: months 11, 12, 1 and 2.
            While (Fromdate.Year * 12 + Fromdate.Month) <= (CDate(strToDate).Year * 12 + CDate(strToDate).Month)
                str_TableName = vw_DeviceLogList
                dt_table = New DataTable
                month = Fromdate.Month
                year = Fromdate.Year
                ' The month is not zero-padded, so month 3 of a year gives the suffix
                ' DeviceLogs_3_ followed by the four-digit year.
                TableSuffix = month & "_" & year
                TableSuffix = "DeviceLogs_" & TableSuffix
                ' String.Replace is case-sensitive and rewrites every occurrence of "DeviceLogs"
                ' in the view text, so each table and qualifier with that exact spelling points to
                ' the month table.
                str_TableName = vw_DeviceLogList.Replace("DeviceLogs", TableSuffix)
                m_OleDbCommand.CommandText = "select * from " & _
                                          " ( " & str_TableName & " )  a  where " & FilterExperession & " order by StringCode" & AscDesc & " ,NumericCode " & AscDesc & ",LogDate Desc"
                ' If nothing has been loaded yet, the month's rows fill the dataset directly and
                ' the key is set again. Otherwise they are merged row by row.
                If SourceDataSet.Tables(0).Rows.Count <= 0 Then
                    Try
                        MyFill(m_OleDbCommand, SourceDataSet)
                        SourceDataSet.Tables(0).PrimaryKey = New DataColumn() {SourceDataSet.Tables(0).Columns("UserId"), SourceDataSet.Tables(0).Columns("LogDate")}
                    Catch ex
                    End Try
                Else
                    Try
                        MyTableFill(m_OleDbCommand, dt_table)
                        dv_Logs = dt_table.DefaultView
                        For i = 0 To dv_Logs.Count - 1
                            ' A row is imported only when its UserId and LogDate pair is not
                            ' already present, so rows loaded earlier take precedence over
                            ' duplicates in later months.
                            dr_Log = GetDuplicateLogDetail(dv_Logs(i)("LogDate"), SourceDataSet.Tables(0), dv_Logs(i)("UserId"))
                            If dr_Log Is Nothing Then
                                SourceDataSet.Tables(0).ImportRow(dv_Logs(i).Row)
                            End If
                        Next
                    Catch ex
                    End Try
                End If
                Fromdate = Fromdate.AddMonths(1)
            End While
            ' Imported rows are added after the existing ones, so only this DefaultView sort gives
            ' newest-first order. Tables(0).Rows itself stays in load order.
            SourceDataSet.Tables(0).DefaultView.Sort = "LogDate Desc"
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the row whose key matches, or Nothing. It works only on a table whose PrimaryKey is
    ''' set to UserId and then LogDate, and the array order must match that key order.
    ''' </summary>
    Public Shared Function GetDuplicateLogDetail(ByVal LogDate As String, ByVal dt_Logs As DataTable, ByVal UserId As String) As DataRow
        Return dt_Logs.Rows.Find(New Object() {UserId, LogDate})
    End Function
    ''' <summary>
    ''' Runs a single query on the item-code-wise canteen view with the same ordering rules as the
    ''' punch-log method, and does no month merging.
    ''' </summary>
    Public Shared Sub GetEmployeeCanteenLogsInDatasset(ByRef SourceDataSet As DataSet, ByVal FilterExperession As String, ByRef objError As eTimeTrackLiteLibrary.Data.Common.ErrorObj, Optional ByVal AscDesc As String = " asc")
        Try
            Dim m_OleDbCommand As OleDbCommand
            setupDB()
            m_OleDbCommand = New OleDbCommand
            m_OleDbCommand.CommandText = "select * from " & _
                                       " ( " & vw_DevicelogsCanteenItemcodeWise & " )  a  where " & FilterExperession & " order by StringCode" & AscDesc & " ,NumericCode " & AscDesc & ",LogDate Desc"
            MyFill(m_OleDbCommand, SourceDataSet)
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try

    End Sub

    ''' <summary>
    ''' Collects punches that have a direction and were logged at or before CheckTime. It reads the
    ''' unsuffixed view and only the month table of CheckTime's own month.
    ''' </summary>
    Public Shared Sub LoadRandomCheckReportData(ByRef SourceDataSet As DataSet, ByVal CheckTime As DateTime, ByRef objError As eTimeTrackLiteLibrary.Data.Common.ErrorObj)
        Try
            Dim m_OleDbCommand As OleDbCommand
            Dim str_TableName As String
            Dim dt_table As DataTable
            Dim month, year, i As Integer
            Dim TableSuffix As String
            Dim ex As Exception
            Dim dv_Logs As DataView
            Dim dr_Log As DataRow


            setupDB()
            m_OleDbCommand = New OleDbCommand
             m_OleDbCommand.CommandText = "select UserId, LogDate,  EmployeeId, AttDirection,  EmployeeCode,  EmployeeName, CompanySName, DepartmentSName from " & _
                                       " ( " & vw_DeviceLogList & " )  a  where AttDirection <> '' and Logdate <= #" & CheckTime.ToString("yyyy-MM-dd HH:mm") & "# order by Logdate Desc"
            MyFill(m_OleDbCommand, SourceDataSet)
            SourceDataSet.Tables(0).PrimaryKey = New DataColumn() {SourceDataSet.Tables(0).Columns("UserId"), SourceDataSet.Tables(0).Columns("LogDate")}

            str_TableName = vw_DeviceLogList
            dt_table = New DataTable
            month = CheckTime.Month
            year = CheckTime.Year
            TableSuffix = month & "_" & year
            TableSuffix = "DeviceLogs_" & TableSuffix
            str_TableName = vw_DeviceLogList.Replace("DeviceLogs", TableSuffix)
            m_OleDbCommand.CommandText = "select UserId, LogDate,  EmployeeId, AttDirection,  EmployeeCode,  EmployeeName, CompanySName, DepartmentSName from " & _
                                      " ( " & str_TableName & " )  a  where AttDirection <> '' and Logdate <= #" & CheckTime.ToString("yyyy-MM-dd HH:mm") & "# order by Logdate Desc"
            ' The merge follows the same rule as the month loop above: fill directly when empty,
            ' otherwise import only UserId and LogDate pairs that are not yet present. Failures of
            ' the month query are ignored.
            If SourceDataSet.Tables(0).Rows.Count <= 0 Then
                Try
                    MyFill(m_OleDbCommand, SourceDataSet)
                    SourceDataSet.Tables(0).PrimaryKey = New DataColumn() {SourceDataSet.Tables(0).Columns("UserId"), SourceDataSet.Tables(0).Columns("LogDate")}
                Catch ex
                End Try
            Else
                Try
                    MyTableFill(m_OleDbCommand, dt_table)
                    dv_Logs = dt_table.DefaultView
                    For i = 0 To dv_Logs.Count - 1
                        dr_Log = GetDuplicateLogDetail(dv_Logs(i)("LogDate"), SourceDataSet.Tables(0), dv_Logs(i)("UserId"))
                        If dr_Log Is Nothing Then
                            SourceDataSet.Tables(0).ImportRow(dv_Logs(i).Row)
                        End If
                    Next
                Catch ex
                End Try
            End If
            SourceDataSet.Tables(0).DefaultView.Sort = "LogDate  Desc"
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub
    ''' <summary>
    ''' Appends one RecordList per stored field to ExportedList in FieldOrder, without clearing
    ''' entries already in the list.
    ''' </summary>
    Public Shared Sub GetCustomReportField(ByVal ReportName As String, ByVal objError As eTimeTrackLiteLibrary.Data.Common.ErrorObj, ByVal ExportedList As ArrayList)
        Try
            setupDB()

            Dim m_OleDbDataReader As OleDbDataReader
            Dim m_OleDbCommand As New OleDbCommand
             m_OleDbCommand.CommandText = "select * from ReportCustom where ReportName=? order by FieldOrder asc "
            ' OleDb binds ? placeholders by position, so the parameter name is not matched against
            ' the SQL. Appending "" turns a Nothing ReportName into an empty string.
            m_OleDbCommand.Parameters.AddWithValue("@ReportName", ReportName & "")
            m_OleDbDataReader = MyExecuteReader(m_OleDbCommand)
            Dim objRecordlist As Data.Common.RecordList
            While (m_OleDbDataReader.Read())

                objRecordlist = New Data.Common.RecordList
                objRecordlist.Valuename = m_OleDbDataReader("ReportFieldValueName")
                objRecordlist.Name = m_OleDbDataReader("ReportFieldDisplayName")
                ExportedList.Add(objRecordlist)
                objRecordlist = Nothing
            End While

        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try

    End Sub
    ''' <summary>
    ''' Replaces a report's saved field list: it deletes every ReportCustom row for the name, then
    ''' inserts one row per list item.
    ''' </summary>
    Public Shared Sub SaveExportedList(ByVal ReportName As String, ByVal ExportedList As ArrayList, ByRef objError As eTimeTrackLiteLibrary.Data.Common.ErrorObj)
        Try
            setupDB()
            Dim i As Integer
            Dim m_OleDbCommand As New OleDbCommand
             m_OleDbCommand.CommandText = "Delete From ReportCustom Where ReportName=?"
            m_OleDbCommand.Parameters.AddWithValue("@ReportName", ReportName & "")
            ' The delete and any inserts already run are not undone by this method if a later
            ' insert fails, for example when an item is not a RecordList and DirectCast throws.
            MyExecuteNonQuery(m_OleDbCommand)
            i = 0
            While ExportedList.Count > i

                ' A new command per row stops parameters from building up across inserts, because
                ' each insert expects exactly four positional values.
                m_OleDbCommand = New OleDbCommand
                 m_OleDbCommand.CommandText = "Insert into ReportCustom(ReportName,ReportFieldDisplayName,ReportFieldValueName,FieldOrder) values(?,?,?,?)"
                m_OleDbCommand.Parameters.AddWithValue("@ReportName", ReportName & "")
                m_OleDbCommand.Parameters.AddWithValue("@ReportFieldDisplayName", DirectCast(ExportedList.Item(i), Data.Common.RecordList).Name & "")
                m_OleDbCommand.Parameters.AddWithValue("@ReportFieldValueName", DirectCast(ExportedList.Item(i), Data.Common.RecordList).Valuename & "")
                ' FieldOrder is 1-based and follows list position. A three-item list is stored as
                ' 1, 2, 3, which GetCustomReportField reads back in the same order.
                m_OleDbCommand.Parameters.AddWithValue("@FieldOrder", i + 1)
                MyExecuteNonQuery(m_OleDbCommand)
                i = i + 1
            End While

        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub
    ''' <summary>
    ''' Joins attendance to employee, company, department and category with inner joins, so
    ''' attendance rows lacking any of those matches are dropped. The result goes into a new DataSet
    ''' assigned to the argument.
    ''' </summary>
    Public Shared Sub LoadReportDataForYearlySummary(ByVal FilterExpression As String, ByRef varErrorObj As Data.Common.ErrorObj, ByRef SourceDataSet As DataSet)
        Try
            setupDB()
            Dim m_OleDbCommand As New OleDbCommand
            m_OleDbCommand.CommandText = " select * from (SELECT Employees.EmployementType,Employees.EmployeeId, Employees.Designation,Employees.EmployeeName, " _
                & "Employees.EmployeeCode,Employees.Location ,Departments.DepartmentSName, Departments.DepartmentId, Companies.CompanyId, Companies.CompanySName, Companies.CompanyIsVisible, " _
                & "Categories.CategoryId, AttendanceLogs.AttendanceDate, AttendanceLogs.Duration, AttendanceLogs.Present, AttendanceLogs.Absent, " _
                & " AttendanceLogs.Status, AttendanceLogs.StatusCode, AttendanceLogs.OverTime, AttendanceLogs.LateBy, AttendanceLogs.EarlyBy ," _
                & " AttendanceLogs.IsOnLeave, AttendanceLogs.LeaveType, AttendanceLogs.LeaveDuration, AttendanceLogs.WeeklyOff, AttendanceLogs.Holiday" _
                & " FROM (Categories INNER JOIN (Departments INNER JOIN (Companies INNER JOIN (AttendanceLogs INNER JOIN Employees ON AttendanceLogs.EmployeeId = Employees.EmployeeId) ON Companies.CompanyId = Employees.CompanyId) ON Departments.DepartmentId = Employees.DepartmentId) ON Categories.CategoryId = Employees.CategoryId))" _
                & "  a   where " & FilterExpression
            SourceDataSet = New DataSet
            MyFill(m_OleDbCommand, SourceDataSet)
        Catch ex As Exception
            varErrorObj.Message = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Returns leave entries joined to the employee and leave type, limited to RecordStatus 1 and
    ''' sorted newest FromDate first, then newest ToDate.
    ''' </summary>
    Public Shared Sub GetLeaveEntryDetailsWithFilterExperession(ByVal FilterExpression As String, ByRef varErrorObj As Data.Common.ErrorObj, ByRef SourceDataSet As DataSet)
        Try
            setupDB()
            Dim m_OleDbCommand As New OleDbCommand
             m_OleDbCommand.CommandText = "select * from " _
          & "(select LeaveTypes.LeaveTypeSName, LeaveEntries.LeaveStatus, LeaveEntries.FromDate, LeaveEntries.ToDate, LeaveEntries.Remarks as LeaveRemarks,LeaveEntries.IsApproved,LeaveEntries.ApprovedBy,Employees.* " _
          & "FROM ((Employees INNER JOIN LeaveEntries ON Employees.EmployeeId = LeaveEntries.EmployeeId) INNER JOIN LeaveTypes ON LeaveEntries.LeaveTypeId = LeaveTypes.LeaveTypeId) )  a  where RecordStatus=1 and " & FilterExpression & " order by FromDate DESC,ToDate DESC"
            MyFill(m_OleDbCommand, SourceDataSet)
        Catch ex As Exception
            ' Stores ex.ToString, so the message carries the exception type and stack trace, not
            ' just the text. Exit Sub still lets Finally run.
            varErrorObj.Message = ex.ToString
            Exit Sub
        Finally
            UnloadDB(False)
        End Try
    End Sub
    ''' <summary>
    ''' Takes special entries of type OD only. The entry's Remarks is renamed SpecialEntriesRemarks
    ''' so it does not clash with columns from Employees.*.
    ''' </summary>
    Public Shared Sub GetOutDoorEntryDetailsWithFilterExperession(ByVal FilterExpression As String, ByRef varErrorObj As Data.Common.ErrorObj, ByRef SourceDataSet As DataSet)
        Try
            setupDB()
            Dim m_OleDbCommand As New OleDbCommand
             m_OleDbCommand.CommandText = "Select * from " _
          & "(select SpecialEntries.FromDate, SpecialEntries.ToDate, SpecialEntries.SpecialType, SpecialEntries.SpecialEntryStatus,SpecialEntries.Duration,SpecialEntries.IsApproved,SpecialEntries.ApprovedBy, SpecialEntries.Remarks as SpecialEntriesRemarks,Employees.* from " _
          & " (SpecialEntries INNER JOIN Employees ON SpecialEntries.EmployeeId=Employees.EmployeeId) )  a where RecordStatus=1 and SpecialType='OD' and " & FilterExpression & " order by FromDate DESC,ToDate DESC"
            MyFill(m_OleDbCommand, SourceDataSet)
        Catch ex As Exception
            varErrorObj.Message = ex.ToString
            Exit Sub
        Finally
            UnloadDB(False)
        End Try
    End Sub
    ''' <summary>
    ''' Adds six named tables to the caller's DataSet: active shifts, holidays in the range,
    ''' employee shifts, department shifts, shift calendar rows and employee details. Tables.Add
    ''' throws if a table with one of these names already exists, so a fresh or cleared DataSet is
    ''' needed for repeat calls.
    ''' </summary>
    Public Shared Sub GetEmployeeShiftSchedulerDetails(ByVal FilterExpression As String, ByVal FromDate As String, ByVal ToDate As String, ByRef varErrorObj As Data.Common.ErrorObj, ByRef SourceDataSet As DataSet)
        Try
            Dim m_OleDbCommand As OleDbCommand
            Setupdb()
            m_OleDbCommand = New OleDbCommand
             m_OleDbCommand.CommandText = "select * from Shifts where RecordStatus=1  "
            SourceDataSet.Tables.Add("ShiftDetails")
            MyTableFill(m_OleDbCommand, SourceDataSet.Tables("ShiftDetails"))
             ' FromDate and ToDate are inserted as given inside date literals here, so they must
             ' already be in a form the database parses as a date.
             m_OleDbCommand.CommandText = "select * from Holidays where HolidayDate  >= #" & FromDate & " # and HolidayDate  <= #" & ToDate & " # "
            SourceDataSet.Tables.Add("HolidayDetails")
            MyTableFill(m_OleDbCommand, SourceDataSet.Tables("HolidayDetails"))
            m_OleDbCommand.CommandText = "Select EmployeeId,ShiftId,FromDate,ToDate from " _
                                    & " ( " & vw_EmployeeShiftDetails & " ) " _
                                    & "a where " & DatewiseFilterExpressionwithFromDateAndTodate(FilterExpression, FromDate, ToDate)
            SourceDataSet.Tables.Add("EmployeeShift")
            MyTableFill(m_OleDbCommand, SourceDataSet.Tables("EmployeeShift"))

            ' The fixed "DepartmentId>0" gives the date overlap condition a leading term to join
            ' with "and".
            m_OleDbCommand.CommandText = "Select DepartmentId,ShiftId,FromDate,ToDate,CompanyId from CompanyDepartmentShifts where " & DatewiseFilterExpressionwithFromDateAndTodate("DepartmentId>0", FromDate, ToDate)
            SourceDataSet.Tables.Add("Departmentshift")
            MyTableFill(m_OleDbCommand, SourceDataSet.Tables("Departmentshift"))

             ' The shift calendar range is widened by one day on each side: FromDate minus one day
             ' up to ToDate plus one day, both reformatted as yyyy-MM-dd.
             m_OleDbCommand.CommandText = "Select * from  ShiftCalendarShifts " _
                                       & " where ShiftDate  >= #" & DateAdd(DateInterval.Day, -1, CDate(FromDate)).ToString("yyyy-MM-dd") & " # and ShiftDate <= #" & DateAdd(DateInterval.Day, 1, CDate(ToDate)).ToString("yyyy-MM-dd") & "#"
            SourceDataSet.Tables.Add("ShiftCalendershift")
            MyTableFill(m_OleDbCommand, SourceDataSet.Tables("ShiftCalendershift"))
            ' An empty filter would leave "where  and", so that case keeps only the RecordStatus
            ' test.
            If FilterExpression <> "" Then
                m_OleDbCommand.CommandText = "select * from " _
                    & " ( " & vw_EmployeeAndCategoryDetails & " )  " _
                    & "a  where " & FilterExpression & " and RecordStatus=1"
            Else
                m_OleDbCommand.CommandText = "select * from " _
                 & " ( " & vw_EmployeeAndCategoryDetails & " )  " _
                 & "a  where  RecordStatus=1"
            End If

            SourceDataSet.Tables.Add("Employee&CategoryDetails")
            MyTableFill(m_OleDbCommand, SourceDataSet.Tables("Employee&CategoryDetails"))
        Catch ex As Exception
            varErrorObj.Message = ex.ToString
            Exit Sub
        Finally
            UnloadDB(False)
        End Try

    End Sub

    ''' <summary>
    ''' Appends a condition that matches rows whose FromDate to ToDate span overlaps the given
    ''' range. The row's span can start inside the range, end inside it, or cover all of it.
    ''' </summary>
    Public Shared Function DatewiseFilterExpressionwithFromDateAndTodate(ByVal FilterExpression As String, ByVal FromDate As String, ByVal ToDate As String) As String
        ' With a filter, the overlap test is joined by "and". Without one, it stands alone. The
        ' outer parentheses keep the three or-terms together under that "and".
        If FilterExpression <> "" Then
            FilterExpression = FilterExpression & " and ((FromDate >= #" & FromDate & "# and "
        Else
            FilterExpression = FilterExpression & "  ((FromDate >= #" & FromDate & "# and "
        End If
        FilterExpression = FilterExpression & " FromDate <= #" & ToDate & "#) or "
        FilterExpression = FilterExpression & " (ToDate >= #" & FromDate & "# and "
        FilterExpression = FilterExpression & " ToDate <= #" & ToDate & "# ) or "
        ' This third term catches spans that enclose the range. For a range of day 5 to day 10, a
        ' row from day 3 to day 12 fails the first two terms, since it starts before and ends
        ' after, but matches here.
        FilterExpression = FilterExpression & " (FromDate <= #" & FromDate & "# and "
        FilterExpression = FilterExpression & " ToDate >= #" & ToDate & "# ))"
        Return FilterExpression
    End Function

    ''' <summary>
    ''' Returns the DefaultView of a DataSet created inside the method. ObjCompanyIdList is placed
    ''' inside In(...) as given, so it must be a comma-separated list of ids.
    ''' </summary>
    Public Shared Sub GetGenerateMemoDetails(ByRef objdataview As DataView, ByVal ObjCompanyIdList As String, ByVal FilterExpression As String, ByRef objError As eTimeTrackLiteLibrary.Data.Common.ErrorObj)
        Try
            setupDB()
            Dim m_OleDbCommand As New OleDbCommand
            m_OleDbCommand.CommandText = "select * from ( " & vw_AttendanceLogs _
                        & " )  a  where RecordStatus =1 and " & "CompanyId In(" & ObjCompanyIdList & ") And " & FilterExpression & " order By StringCode,NumericCode"
            Dim objDataSet As New System.Data.DataSet
            MyFill(m_OleDbCommand, objDataSet)
            objdataview = objDataSet.Tables(0).DefaultView
        Catch ex As Exception
            objError.Message = ex.ToString
            Exit Sub
        Finally
            UnloadDB(False)
        End Try

    End Sub
    Public Shared Sub LoadReportDataForVehicleLogs(ByVal FilterExpression As String, ByRef varErrorObj As Data.Common.ErrorObj, ByRef SourceDataSet As DataSet)
        Try
            setupDB()
            Dim m_OleDbCommand As New OleDbCommand
             ' vw_VehicleLogs is used as a whole statement, not as a subquery, so its text must
             ' end where a where clause can follow.
             m_OleDbCommand.CommandText = vw_VehicleLogs _
                                      & " where " & FilterExpression & " order by VehicleIntime desc,VehicleoutTime desc "
            SourceDataSet = New DataSet
            MyFill(m_OleDbCommand, SourceDataSet)
        Catch ex As Exception
            varErrorObj.Message = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' The pay slip, loan and reimbursement loaders share one pattern: query one view with the
    ''' caller's filter and order by StringCode then NumericCode, both in the AscDesc direction.
    ''' AscDesc needs a leading space.
    ''' </summary>
    Public Shared Sub GetEmployeePaySlipRecordInDatasset(ByRef SourceDataSet As DataSet, ByVal FilterExperession As String, ByRef objError As eTimeTrackLiteLibrary.Data.Common.ErrorObj, Optional ByVal AscDesc As String = " asc")
        Try
            Dim m_OleDbCommand As OleDbCommand
            setupDB()
            m_OleDbCommand = New OleDbCommand
             m_OleDbCommand.CommandText = "select * from " _
                & " ( " & vw_Payslip & " )  a  where " & FilterExperession & " order by StringCode" & AscDesc & " ,NumericCode " & AscDesc & ""
            MyFill(m_OleDbCommand, SourceDataSet)
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try

    End Sub

    Public Shared Sub GetEmployeeLoanRecordInDatasset(ByRef SourceDataSet As DataSet, ByVal FilterExperession As String, ByRef objError As eTimeTrackLiteLibrary.Data.Common.ErrorObj, Optional ByVal AscDesc As String = " asc")
        Try
            Dim m_OleDbCommand As OleDbCommand
            setupDB()
            m_OleDbCommand = New OleDbCommand
             m_OleDbCommand.CommandText = "select * from " _
                & " ( " & vw_LoanDetails & " )  a  where " & FilterExperession & " order by StringCode" & AscDesc & " ,NumericCode " & AscDesc & ""
            MyFill(m_OleDbCommand, SourceDataSet)
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try

    End Sub


    Public Shared Sub GetEmployeeReimbursementRecordInDatasset(ByRef SourceDataSet As DataSet, ByVal FilterExperession As String, ByRef objError As eTimeTrackLiteLibrary.Data.Common.ErrorObj, Optional ByVal AscDesc As String = " asc")
        Try
            Dim m_OleDbCommand As OleDbCommand
            setupDB()
            m_OleDbCommand = New OleDbCommand
             m_OleDbCommand.CommandText = "select * from " _
                & " ( " & vw_Reimbursement & " )  a  where " & FilterExperession & " order by StringCode" & AscDesc & " ,NumericCode " & AscDesc & ""
            MyFill(m_OleDbCommand, SourceDataSet)
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the StatusCode of the first attendance row for the employee on that date, or "" when
    ''' there is none.
    ''' </summary>
    Public Shared Function GetDayStatusByEmployeeIdAndAttDate(ByVal EmployeeId As Integer, ByVal AttendanceDate As DateTime, ByRef objErrorObj As Data.Common.ErrorObj) As String

        Try
            Dim m_OleDbDataReader As OleDbDataReader
            setupDB()
            ' Formatting keeps only the date, so any time part of AttendanceDate plays no part in
            ' the match.
            Dim m_OleDbCommand As New OleDbCommand("Select StatusCode from AttendanceLogs Where EmployeeId=" & EmployeeId & " and AttendanceDate= #" & AttendanceDate.ToString("yyyy-MM-dd") & "#")
            m_OleDbDataReader = MyExecuteReader(m_OleDbCommand)
            If m_OleDbDataReader.Read() Then
                Return m_OleDbDataReader("StatusCode")
            Else
                Return ""
            End If
        Catch ex As Exception
            objErrorObj.Message = ex.Message
            ' With the String return type, 0 is returned as "0", so a caller sees "0" and a filled
            ' objErrorObj.Message when an error occurs.
            Return 0
        Finally
            UnloadDB(False)
        End Try
    End Function

    ''' <summary>
    ''' Loads punches from device 1 joined to employees on EmployeeCodeInDevice, then merges the
    ''' rows of each month table between strFromDate and strToDate, as in the punch-log loader
    ''' above.
    ''' </summary>
    Public Shared Sub GetManualEntryDetailsWithFilterExperession(ByVal FilterExpression As String, ByRef varErrorObj As Data.Common.ErrorObj, ByRef SourceDataSet As DataSet, ByVal strFromDate As String, ByVal strToDate As String)
        Try
            Dim m_OleDbCommand As OleDbCommand
            Dim Fromdate As DateTime
            Dim dt_table As DataTable
            Dim month, year, i As Integer
            Dim TableSuffix As String
            Dim ex As Exception
            Dim dv_Logs As DataView
            Dim dr_Log As DataRow
            setupDB()
            m_OleDbCommand = New OleDbCommand

            ' Device columns C2 and C3 are renamed DC2 and DC3 so they do not clash with columns
            ' from Employees.*.
            m_OleDbCommand.CommandText = "Select * from " _
         & "(select DeviceLogs.UserId,DeviceLogs.LogDate,DeviceLogs.DeviceId,DeviceLogs.C2 as DC2,DeviceLogs.C3 as DC3,Employees.* from  " _
         & "(DeviceLogs INNER JOIN Employees ON DeviceLogs.UserId=Employees.EmployeeCodeInDevice) )  a where RecordStatus=1 and DeviceId=1 and " & FilterExpression & " order by LogDate Desc"

            MyFill(m_OleDbCommand, SourceDataSet)
            SourceDataSet.Tables(0).PrimaryKey = New DataColumn() {SourceDataSet.Tables(0).Columns("UserId"), SourceDataSet.Tables(0).Columns("LogDate")}
            Fromdate = CDate(strFromDate)
            While (Fromdate.Year * 12 + Fromdate.Month) <= (CDate(strToDate).Year * 12 + CDate(strToDate).Month)
                dt_table = New DataTable
                month = Fromdate.Month
                year = Fromdate.Year
                TableSuffix = month & "_" & year
                TableSuffix = "DeviceLogs_" & TableSuffix

                m_OleDbCommand.CommandText = "Select * from " _
                 & "(select DeviceLogs.UserId,DeviceLogs.LogDate,DeviceLogs.DeviceId,DeviceLogs.C2 as DC2,DeviceLogs.C3 as DC3,Employees.* from  " _
                 & "(DeviceLogs INNER JOIN Employees ON DeviceLogs.UserId=Employees.EmployeeCodeInDevice) )  a where RecordStatus=1 and DeviceId=1 and " & FilterExpression & " order by LogDate Desc"
                ' The replace runs on the whole statement, so both the table name and the
                ' DeviceLogs. column qualifiers switch to the month table.
                m_OleDbCommand.CommandText = m_OleDbCommand.CommandText.Replace("DeviceLogs", TableSuffix)

                If SourceDataSet.Tables(0).Rows.Count <= 0 Then
                    Try
                        MyFill(m_OleDbCommand, SourceDataSet)
                        SourceDataSet.Tables(0).PrimaryKey = New DataColumn() {SourceDataSet.Tables(0).Columns("UserId"), SourceDataSet.Tables(0).Columns("LogDate")}
                    Catch ex
                    End Try
                Else
                    Try
                        MyTableFill(m_OleDbCommand, dt_table)
                        dv_Logs = dt_table.DefaultView
                        For i = 0 To dv_Logs.Count - 1
                            ' As before, a month row is added only if no row with the same UserId
                            ' and LogDate is already loaded, so the first copy found is the one
                            ' kept.
                            dr_Log = GetDuplicateLogDetail(dv_Logs(i)("LogDate"), SourceDataSet.Tables(0), dv_Logs(i)("UserId"))
                            If dr_Log Is Nothing Then
                                SourceDataSet.Tables(0).ImportRow(dv_Logs(i).Row)
                            End If
                        Next
                    Catch ex
                    End Try
                End If
                Fromdate = Fromdate.AddMonths(1)
            End While

            ' Rows imported from month tables are appended unsorted, so this view sort gives
            ' newest-first order. The underlying table keeps load order.
            SourceDataSet.Tables(0).DefaultView.Sort = "LogDate Desc"
        Catch ex As Exception
            varErrorObj.Message = ex.ToString
            Exit Sub
        Finally
            UnloadDB(False)
        End Try

    End Sub
End Class
