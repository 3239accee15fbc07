' Saves one computed attendance day for an employee. In the normal path it applies absence rules
' to the day's counters and status, fills a new row for the shared in-memory attendance table, and
' may rewrite earlier off days as absent, either in that table or in the AttendanceLogs database
' table. In the random-check path it only writes each punch's direction back to DeviceLogs and to
' the month-named DeviceLogs table. Earlier days are found through GetAttendanceDetail, which
' tries the employee dataset's AttendanceLogs table before the global table, while
' GetTempAttendanceDetail searches only the global table so rows not yet stored can be edited in
' place. GetEmployeeAssignedShift resolves a day's shift id from master settings, roster, employee
' and department assignments and shift calendars.
Imports eTimeTrackLiteLibrary.General_Methods
Imports eTimeTrackLiteLibrary.Data.Master

Partial Public Class CalculateAttendenceManagement
    Inherits DatabaseConnection
    ''' <summary>
    ''' The shared ContinousLateCount counter is read and lowered here, so the days of one employee
    ''' need to be processed one after another for the late penalty to follow the count.
    ''' </summary>
    Private Shared Sub SaveAttendanceLogNew(ByVal objAttendenceLogs As AttendenceLogs, ByRef EmployeeDataSet As DataSet, ByVal RandomCheckPurpose As Boolean, ByRef GlobalAttendanceLogsDataset As DataSet)
        Try
            setupDB()
            ' The row takes the schema of the global table but is only filled when the date lies
            ' in the employment range, and it is added to the table near the end.
            Dim newRow = GlobalAttendanceLogsDataset.Tables(0).NewRow()
            Dim cmd As New OleDb.OleDbCommand

            ' A negative duration is clamped, so -15 becomes 0 before it is stored.
            If objAttendenceLogs.Duration < 0 Then
                objAttendenceLogs.Duration = 0
                newRow("Duration") = objAttendenceLogs.Duration
            End If

            ' A value of -1 means no overtime override; any other value, for example 30, replaces
            ' OverTime with 30.
            If objAttendenceLogs.OverTimeE <> -1 Then
                objAttendenceLogs.OverTime = objAttendenceLogs.OverTimeE
                newRow("OverTime") = objAttendenceLogs.OverTimeE
            End If

            ' The random-check path only rewrites punch directions and skips the absence rules and
            ' the filling of the row.
            If RandomCheckPurpose Then
                Dim i As Integer = 0
                If objAttendenceLogs.LogRecords IsNot Nothing AndAlso objAttendenceLogs.LogRecords.Count > 0 Then
                    Dim empcode = objAttendenceLogs.EmployeeCode
                    While objAttendenceLogs.LogRecords.Count > i
                        cmd.Parameters.Clear()
                        ' The OleDb placeholders are positional, so the direction parameter has to
                        ' be added before the user id to match the order of the question marks;
                        ' the log time goes in as a literal with seconds so that it matches the
                        ' exact punch.
                        cmd.CommandText = "update DeviceLogs set AttDirection = ? where UserId= ? and LogDate= #" & CDate(objAttendenceLogs.LogRecords(i).LogDate).ToString("yyyy-MM-dd HH:mm:ss") & "#"
                        ' If(..., "") turns a Nothing direction into an empty string before
                        ' binding.
                        cmd.Parameters.AddWithValue("@AttDirection", If(CStr(objAttendenceLogs.LogRecords(i).direction), ""))
                        cmd.Parameters.AddWithValue("@UserId", If(empcode, ""))
                        MyExecuteNonQuery(cmd)

                        Dim month As Integer = Convert.ToDateTime(objAttendenceLogs.LogRecords(i).LogDate).Month
                        Dim year As Integer = Convert.ToDateTime(objAttendenceLogs.LogRecords(i).LogDate).Year
                        ' The month is not zero-padded, so a log in March goes to DeviceLogs_3_
                        ' followed by the four-digit year.
                        Dim tablename As String = month & "_" & year
                        tablename = "DeviceLogs_" & tablename
                        cmd.Parameters.Clear()
                        cmd.CommandText = "update " & tablename & " set AttDirection = ? where UserId= ? and LogDate= #" & CDate(objAttendenceLogs.LogRecords(i).LogDate).ToString("yyyy-MM-dd HH:mm:ss") & "#"
                        cmd.Parameters.AddWithValue("@AttDirection", If(CStr(objAttendenceLogs.LogRecords(i).direction), ""))
                        cmd.Parameters.AddWithValue("@UserId", If(empcode, ""))
                        MyExecuteNonQuery(cmd)
                        i = i + 1
                    End While
                    ' The parameters are cleared so that the later Update commands, which have no
                    ' placeholders, run on an empty collection.
                    cmd.Parameters.Clear()

                End If
            Else
                If objAttendenceLogs.MarkWOandHAsAbsent Then
                    ' A holiday or weekly off with no presence that follows an absent day becomes
                    ' a full absence, and its off flags are cleared, unless the employee is on
                    ' leave.
                    If objAttendenceLogs.PrevdayIsAbsent And (objAttendenceLogs.Holiday Or objAttendenceLogs.WeeklyOff) And objAttendenceLogs.Present = 0 And Not objAttendenceLogs.IsOnLeave Then
                        objAttendenceLogs.Absent = 1
                        objAttendenceLogs.Status = "Absent"
                        objAttendenceLogs.StatusCode = "A"
                        objAttendenceLogs.Holiday = 0
                        objAttendenceLogs.WeeklyOff = 0
                    End If
                End If
                ' The late penalty applies only to a working day with a full presence (Present
                ' exactly 1) that is not on leave. Example: with ContiousLateDays 3 and
                ' ContinousLateCount 4 the penalty applies and the count drops to 1.
                If objAttendenceLogs.MarkAsAbsentForContiousdays And objAttendenceLogs.Holiday = 0 And objAttendenceLogs.WeeklyOff = 0 And Not objAttendenceLogs.IsOnLeave And ContinousLateCount >= objAttendenceLogs.ContiousLateDays And objAttendenceLogs.Present = 1 Then

                    ' Half Day moves Present from 1 to 0.5 and Absent up by 0.5. Any other
                    ' AbsentDayType keeps the counters, but the suffix is still added and the
                    ' count is still reduced.
                    If objAttendenceLogs.AbsentDayType = "Half Day" Then
                        objAttendenceLogs.Absent += 0.5
                        objAttendenceLogs.Present -= 0.5
                        objAttendenceLogs.Status = "½Present"
                        objAttendenceLogs.StatusCode = "½P"
                    ElseIf objAttendenceLogs.AbsentDayType = "Full Day" Then

                        objAttendenceLogs.Absent = 1
                        objAttendenceLogs.Present = 0
                        objAttendenceLogs.StatusCode = "A"
                        objAttendenceLogs.Status = "Absent"
                    End If
                    ' The OD suffix is added before the late suffix, which gives for example
                    ' "Absent(On OD)(Due to Continous Late)" with the code "A(OD)".
                    If objAttendenceLogs.IsonSpecialOff Then
                        objAttendenceLogs.Status = objAttendenceLogs.Status & "(On OD)"
                        objAttendenceLogs.StatusCode = objAttendenceLogs.StatusCode & "(OD)"
                    End If
                    objAttendenceLogs.Status = objAttendenceLogs.Status & "(Due to Continous Late)"
                    ContinousLateCount = ContinousLateCount - objAttendenceLogs.ContiousLateDays
                End If
                ' Late and early minutes are zeroed before they are copied into the row.
                If objAttendenceLogs.IsOnLeave Then
                    objAttendenceLogs.EarlyBy = 0
                    objAttendenceLogs.LateBy = 0
                End If
                ' The range check includes both ends, the joining date and the relieving date.
                If objAttendenceLogs.AttendanceDate >= objAttendenceLogs.DOJ And objAttendenceLogs.AttendanceDate <= objAttendenceLogs.DOR Then
                    ' The date is stored as a yyyy-MM-dd string, which is the key format used by
                    ' the later lookups with PreDaydate.
                    newRow("AttendanceDate") = objAttendenceLogs.AttendanceDate.ToString("yyyy-MM-dd")
                    newRow("EmployeeId") = objAttendenceLogs.EmployeeId

                    newRow("InTime") = objAttendenceLogs.InTime.ToString("yyyy-MM-dd HH:mm:ss")
                    newRow("InDeviceId") = objAttendenceLogs.InDeviceId

                    newRow("OutTime") = objAttendenceLogs.OutTime.ToString("yyyy-MM-dd HH:mm:ss")
                    newRow("OutDeviceId") = objAttendenceLogs.OutDeviceId
                    newRow("Duration") = objAttendenceLogs.Duration
                    newRow("LateBy") = objAttendenceLogs.LateBy
                    newRow("EarlyBy") = objAttendenceLogs.EarlyBy

                    ' CInt of a True Boolean in Visual Basic gives -1, so the flag columns hold -1
                    ' or 0.
                    newRow("IsOnLeave") = CInt(objAttendenceLogs.IsOnLeave)
                    newRow("LeaveTypeId") = objAttendenceLogs.LeaveTypeId
                    newRow("LeaveType") = objAttendenceLogs.LeaveType
                    newRow("LeaveDuration") = objAttendenceLogs.LeaveDuration
                    newRow("LeaveRemarks") = objAttendenceLogs.LeaveRemarks
                    newRow("PunchRecords") = objAttendenceLogs.PunchRecords
                    newRow("ShiftId") = objAttendenceLogs.ShiftId
                    newRow("Status") = objAttendenceLogs.Status
                    newRow("StatusCode") = objAttendenceLogs.StatusCode
                    newRow("P1Status") = objAttendenceLogs.P1Status
                    newRow("P2Status") = objAttendenceLogs.P2Status
                    newRow("P3Status") = objAttendenceLogs.P3Status
                    newRow("IsonSpecialOff") = CInt(objAttendenceLogs.IsonSpecialOff)
                    newRow("SpecialOffType") = objAttendenceLogs.SpecialOffType
                    newRow("SpecialOffRemark") = objAttendenceLogs.SpecialOffRemark
                    newRow("SpecialOffDuration") = objAttendenceLogs.SpecialOffDuration
                    newRow("OverTime") = objAttendenceLogs.OverTime

                    newRow("Holiday") = objAttendenceLogs.Holiday
                    newRow("WeeklyOff") = objAttendenceLogs.WeeklyOff

                    newRow("Absent") = objAttendenceLogs.Absent
                    newRow("Present") = objAttendenceLogs.Present

                    newRow("MissedOutPunch") = CInt(objAttendenceLogs.IsMissedOutPunch)
                    newRow("OverTimeE") = objAttendenceLogs.OverTimeE

                End If
            End If
            ' When today is an absence on a working day, this walks backward over each immediately
            ' preceding off day that had no presence and marks it absent. Example: absent Monday,
            ' Sunday and Saturday off with no presence, Friday worked: Sunday and Saturday are
            ' marked, and the walk stops at Friday.
            If objAttendenceLogs.IsPreDayMarkAsAbsent And objAttendenceLogs.Absent > 0 And Not objAttendenceLogs.IsOnLeave And objAttendenceLogs.WeeklyOff = 0 And objAttendenceLogs.Holiday = 0 And objAttendenceLogs.AttendanceDate >= objAttendenceLogs.DOJ And objAttendenceLogs.AttendanceDate <= objAttendenceLogs.DOR Then
                Dim FindPrevday As Boolean = True
                Dim PreDaydate As Date = DateAdd(DateInterval.Day, -1, objAttendenceLogs.AttendanceDate)
                Dim prvDayAtt As DataRow = Nothing
                ' The loop ends only by Exit Do: at a date with no row, or at the first day that
                ' is not an off day without presence.
                Do While (1)
                    prvDayAtt = Nothing

                    prvDayAtt = GetAttendanceDetail(PreDaydate.ToString("yyyy-MM-dd"), GlobalAttendanceLogsDataset.Tables(0), objAttendenceLogs.EmployeeId.ToString, EmployeeDataSet.Tables("AttendanceLogs"))
                    If prvDayAtt Is Nothing Then
                        FindPrevday = False
                        Exit Do
                    End If
                    ' And and Or do not short-circuit here, so every conversion runs, and a null
                    ' in any of these columns throws into the outer Catch.
                    If (CInt(prvDayAtt("Weeklyoff")) = 1 Or CInt(prvDayAtt("Holiday")) = 1) And CDbl(prvDayAtt("Present")) = 0 Then

                        Dim TempPrvDayAtt As DataRow = Nothing
                        ' If the global table holds a row for that date, that row is edited in
                        ' memory; otherwise the row that was found is updated in the database by
                        ' its AttendanceLogId.
                        TempPrvDayAtt = GetTempAttendanceDetail(PreDaydate.ToString("yyyy-MM-dd"), GlobalAttendanceLogsDataset.Tables(0), objAttendenceLogs.EmployeeId.ToString)
                        If TempPrvDayAtt Is Nothing Then
                            cmd.CommandText = "Update AttendanceLogs set  Status='Absent' , StatusCode='A' , Absent=1 , Weeklyoff=0, Holiday=0 where AttendanceLogId=" & CInt(prvDayAtt("AttendanceLogId"))
                            MyExecuteNonQuery(cmd)
                        Else
                            TempPrvDayAtt("Status") = "Absent"
                            TempPrvDayAtt("StatusCode") = "A"
                            TempPrvDayAtt("Absent") = 1
                            TempPrvDayAtt("Weeklyoff") = 0
                            TempPrvDayAtt("Holiday") = 0

                        End If
                        PreDaydate = DateAdd(DateInterval.Day, -1, PreDaydate)
                    Else
                        FindPrevday = False
                        Exit Do
                    End If
                Loop
            End If
            ' This rule runs only when neither of the other two off-day rules is enabled, and only
            ' for a full absence (Absent exactly 1), so a half-day absence does not trigger it.
            If objAttendenceLogs.IsMarkAsAbsentIfBothPreAndSuffixDayAbsent And Not objAttendenceLogs.IsPreDayMarkAsAbsent And Not objAttendenceLogs.MarkWOandHAsAbsent And objAttendenceLogs.AttendanceDate >= objAttendenceLogs.DOJ And objAttendenceLogs.AttendanceDate <= objAttendenceLogs.DOR Then
                If objAttendenceLogs.Absent = 1 And Not objAttendenceLogs.IsOnLeave And objAttendenceLogs.WeeklyOff = 0 And objAttendenceLogs.Holiday = 0 Then
                    Dim FindPrevday As Boolean = True
                    Dim PreDaydate As Date = DateAdd(DateInterval.Day, -1, objAttendenceLogs.AttendanceDate)
                    Dim PrevdayIsAbsent As String = ""
                    Dim PrevdayIsAbsentWithoutLeave As Boolean = False
                    Dim PrvDayAtt As DataRow = Nothing
                    ' The off days are only collected here, so that none is changed until the
                    ' regular day before them has been checked.
                    Dim OffDays As New List(Of Date)
                    Do While (1)
                        PrvDayAtt = Nothing
                        PrvDayAtt = GetAttendanceDetail(PreDaydate.ToString("yyyy-MM-dd"), GlobalAttendanceLogsDataset.Tables(0), objAttendenceLogs.EmployeeId.ToString, EmployeeDataSet.Tables("AttendanceLogs"))
                        If PrvDayAtt Is Nothing Then
                            FindPrevday = False
                            Exit Do
                        End If
                        ' An off day with any presence ends the walk, and nothing is marked.
                        If CInt(PrvDayAtt("Weeklyoff")) = 1 Or CInt(PrvDayAtt("Holiday")) = 1 Then
                            If CDbl(PrvDayAtt("Present")) = 0 Then
                                OffDays.Add(PreDaydate)
                                PreDaydate = DateAdd(DateInterval.Day, -1, PreDaydate)
                            Else
                                FindPrevday = False
                                Exit Do
                            End If
                        Else
                            FindPrevday = False
                            ' Example: absent Monday, with Saturday and Sunday off. If Friday has
                            ' Present 0 and is not on leave, Saturday and Sunday become absent; if
                            ' Friday is on leave, they stay unchanged.
                            If CDbl(PrvDayAtt("Present")) = 0 And Not CBool(PrvDayAtt("IsOnLeave")) Then
                                PrevdayIsAbsentWithoutLeave = True
                            End If

                            Exit Do
                        End If
                    Loop
                    ' The off days are marked only when the regular day before them was absent
                    ' and not on leave.
                    If PrevdayIsAbsentWithoutLeave Then
                        For Each PreDaydate In OffDays
                            ' Each date is looked up again, because the loop kept only the dates
                            ' and not the rows.
                            PrvDayAtt = GetAttendanceDetail(PreDaydate.ToString("yyyy-MM-dd"), GlobalAttendanceLogsDataset.Tables(0), objAttendenceLogs.EmployeeId.ToString, EmployeeDataSet.Tables("AttendanceLogs"))
                            Dim TempPrvDayAtt As DataRow = Nothing
                            TempPrvDayAtt = GetTempAttendanceDetail(PreDaydate.ToString("yyyy-MM-dd"), GlobalAttendanceLogsDataset.Tables(0), objAttendenceLogs.EmployeeId.ToString)
                            If TempPrvDayAtt Is Nothing Then
                                cmd.CommandText = "Update AttendanceLogs set  Status='Absent' , StatusCode='A' , Absent=1 , Weeklyoff=0, Holiday=0 where AttendanceLogId= " & CInt(PrvDayAtt("AttendanceLogId"))
                                MyExecuteNonQuery(cmd)
                            Else
                                TempPrvDayAtt("Status") = "Absent"
                                TempPrvDayAtt("StatusCode") = "A"
                                TempPrvDayAtt("Absent") = 1
                                TempPrvDayAtt("Weeklyoff") = 0
                                TempPrvDayAtt("Holiday") = 0
                            End If
                        Next
                    End If

                End If
            End If
            Try
                ' AcceptChanges commits the in-memory edits to earlier rows before the new row is
                ' added, so that only the new row stays in the Added state.
                GlobalAttendanceLogsDataset.Tables(0).AcceptChanges()
                ' If a row with the same employee and date key is already in the table, Add
                ' throws, the empty Catch absorbs it, and the existing row is kept.
                GlobalAttendanceLogsDataset.Tables(0).Rows.Add(newRow)
            Catch ex As Exception
            End Try
            ' This still runs when the row could not be added, because the inner Try absorbs that
            ' failure.
            KeepAttendanceLog(objAttendenceLogs, EmployeeDataSet)
        Catch ex As Exception

        End Try
    End Sub
    
    ''' <summary>
    ''' The employee's table (dt_Att1) is searched first and the global table second. Rows.Find
    ''' needs a primary key on both tables, with the employee id first and the yyyy-MM-dd date
    ''' string second.
    ''' </summary>
    Public Shared Function GetAttendanceDetail(ByVal AttDate As String, ByVal dt_Att As DataTable, ByVal EmployeeId As String, ByVal dt_Att1 As DataTable) As DataRow
        Dim Attendance As DataRow = Nothing
        Attendance = dt_Att1.Rows.Find(New Object() {EmployeeId, AttDate})
        If Attendance Is Nothing Then
            Return dt_Att.Rows.Find(New Object() {EmployeeId, AttDate})
        Else
            Return Attendance
        End If
    End Function

    ''' <summary>
    ''' This is a single-table lookup with the same key order as GetAttendanceDetail.
    ''' </summary>
    Public Shared Function GetAttendanceUpdatedDetail(ByVal AttDate As String, ByVal dt_Att As DataTable, ByVal EmployeeId As String) As DataRow
        Return dt_Att.Rows.Find(New Object() {EmployeeId, AttDate})
    End Function

    ''' <summary>
    ''' The caller passes the global table here, to see whether a day's row is still held in memory
    ''' and can be edited there.
    ''' </summary>
    Public Shared Function GetTempAttendanceDetail(ByVal AttDate As String, ByVal dt_Att As DataTable, ByVal EmployeeId As String) As DataRow
        Return dt_Att.Rows.Find(New Object() {EmployeeId, AttDate})
    End Function

    ''' <summary>
    ''' The function returns 0 when no shift resolves. Each source counts only when it has exactly
    ''' one row, and the sources are tried in this order: roster, then employee shift, then
    ''' department shift.
    ''' </summary>
    Public Shared Function GetEmployeeAssignedShift(ByVal GlobalDataSet As DataSet, ByVal LocalDataset As DataSet, ByVal AttendanceDate As String, ByVal EmployeeId As Integer) As Integer
        Dim cmd As New OleDb.OleDbCommand
        Dim ShiftId As Integer = 0

        ' Only the first MasterSettings row is read, and a fixed-shift setup always gets shift 2.
        If CBool(GlobalDataSet.Tables("MasterSettings").Rows(0)("IsFixedShift")) Then
            ShiftId = 2
        Else
            If LocalDataset.Tables("EmpShiftFromRosters").Rows.Count = 1 Then
                ShiftId = LocalDataset.Tables("EmpShiftFromRosters").Rows(0)("ShiftId")
            ElseIf LocalDataset.Tables("EmployeeShift").Rows.Count = 1 Then
                ShiftId = LocalDataset.Tables("EmployeeShift").Rows(0)("ShiftId")
            ElseIf LocalDataset.Tables("DepartmentShift").Rows.Count = 1 Then
                ShiftId = LocalDataset.Tables("DepartmentShift").Rows(0)("ShiftId")
            End If
            If ShiftId <> 0 Then
                ' A shift that appears anywhere in the global roster table is kept only when this
                ' employee has a roster entry for this date with the same shift; otherwise the
                ' result is 0.
                Dim dv_Shiftassigned As New DataView(GlobalDataSet.Tables("EmpShiftFromRosters"), "ShiftId = " & ShiftId, "", DataViewRowState.CurrentRows)
                If dv_Shiftassigned.Count > 0 Then
                    ' The date goes into the RowFilter as a #yyyy-MM-dd# literal, and the employee
                    ' id is compared as a number.
                    Dim dv_emp_day_Shiftassigned As New DataView(GlobalDataSet.Tables("EmpShiftFromRosters"), "ShiftDate = #" & CDate(AttendanceDate).ToString("yyyy-MM-dd") & "# and ShiftId=" & ShiftId & " and EmployeeId=" & EmployeeId, "", DataViewRowState.CurrentRows)
                    If dv_emp_day_Shiftassigned.Count = 1 Then
                        ShiftId = dv_emp_day_Shiftassigned(0)("ShiftId")
                    Else
                        ShiftId = 0
                    End If
                End If
            End If
            If ShiftId <> 0 Then
                ' If the shift is of type ShiftCalendar, its id is used as the calendar id to find
                ' the actual shift for the date. Example: calendar shift 7 with an entry whose
                ' ShiftId is 3 on that date gives 3; with no entry, or more than one, it gives 0.
                Dim dv_Shiftcalendar As New DataView(GlobalDataSet.Tables("ShiftDetails"), "ShiftId = " & ShiftId & " and ShiftType='ShiftCalendar'", "", DataViewRowState.CurrentRows)
                If dv_Shiftcalendar.Count > 0 Then
                    Dim dv_from_shiftcalendar As New DataView(GlobalDataSet.Tables("ShiftCalendershift"), "ShiftDate = #" & CDate(AttendanceDate).ToString("yyyy-MM-dd") & "# and ShiftCalendarId=" & ShiftId, "", DataViewRowState.CurrentRows)
                    If dv_from_shiftcalendar.Count = 1 Then
                        ShiftId = dv_from_shiftcalendar(0)("ShiftId")
                    Else
                        ShiftId = 0
                    End If
                End If
            End If
        End If
        Return ShiftId
    End Function
End Class
