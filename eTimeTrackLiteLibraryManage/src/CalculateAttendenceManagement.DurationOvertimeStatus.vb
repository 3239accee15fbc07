' Works out one attendance day against its shift: minutes worked before shift start and after
' shift end, break deductions, late and early minutes, overtime, the status code, and the
' per-period statuses between breaks. Each routine reads and writes fields on the same
' AttendenceLogs object, so later steps depend on earlier ones. CalculateOT reads the before and
' after minutes that AdjustDurationAccordingToShiftDetails stores on the log. CalculateStatus
' reads the Duration left after those minutes and the overtime have been taken out.
' GetDayBeginAndEndTime gives the punch window for the day, bounded by the next day's assigned
' shift.
Imports eTimeTrackLiteLibrary
Imports System.Data.SqlClient
Imports eTimeTrackLiteLibrary.DatabaseConnection
Imports eTimeTrackLiteLibrary.DataBaseOpearationsManagement
Imports eTimeTrackLiteLibrary.DBOperations
Imports eTimeTrackLiteLibrary.Data.Master

Partial Public Class CalculateAttendenceManagement
    Inherits DatabaseConnection
    ''' <summary>
    ''' Stores the shift id and length on the log, then the minutes outside the shift, then break
    ''' deductions and late/early minutes. objCategory is ByRef and its grace fields may be
    ''' overwritten, so the caller's category keeps the shift's grace time afterwards.
    ''' </summary>
    Private Shared Function AdjustDurationAccordingToShiftDetails(ByRef objAttendanceLog As AttendenceLogs, ByRef objshift As Shift, ByRef objCategory As Category) As Integer

        Dim PbeforeSft As Integer
        Dim PAfterSft As Integer
        Dim i As Integer
        Dim x As Integer

        objAttendanceLog.ShiftId = objshift.ShiftId
        ' ShiftDuration is the absolute minute span from shift begin to shift end, e.g. 09:00 to
        ' 18:00 gives 540.
        objAttendanceLog.ShiftDuration = Math.Abs(DateDiff(DateInterval.Minute, objshift.ShiftBeginDateTime, objshift.ShiftEndDateTime))

        PbeforeSft = 0
        PAfterSft = 0
        ' With first/last punch mode only the two outer punches count: shift 09:00-18:00, first
        ' 08:30, last 18:45 gives 30 minutes before and 45 after.
        If objCategory.ConsiderFirstLastPunch Then
            If objshift.ShiftBeginDateTime > objAttendanceLog.FirstPunch Then
                PbeforeSft = Math.Abs(DateDiff(DateInterval.Minute, objshift.ShiftBeginDateTime, objAttendanceLog.FirstPunch))
                ' When the whole stay ends before the shift begins, the entire first-to-last span
                ' counts as before-shift time.
                If objAttendanceLog.LastPunch < objshift.ShiftBeginDateTime Then
                    PbeforeSft = Math.Abs(DateDiff(DateInterval.Minute, objAttendanceLog.LastPunch, objAttendanceLog.FirstPunch))
                End If
            End If
            If objshift.ShiftEndDateTime < objAttendanceLog.LastPunch Then
                PAfterSft = Math.Abs(DateDiff(DateInterval.Minute, objshift.ShiftEndDateTime, objAttendanceLog.LastPunch))
                ' Likewise a stay that starts after shift end counts entirely as after-shift time.
                If objAttendanceLog.FirstPunch > objshift.ShiftEndDateTime Then
                    PAfterSft = Math.Abs(DateDiff(DateInterval.Minute, objAttendanceLog.FirstPunch, objAttendanceLog.LastPunch))
                End If
            End If
        Else
            ' Otherwise individual in/out punches are paired. arl holds the punches strictly
            ' before shift begin, and arlAfter holds those after shift end, so time inside the
            ' shift is excluded.
            i = 0
            Dim arl As New ArrayList
            Dim arlAfter As New ArrayList
            While i < objAttendanceLog.LogRecords.Count AndAlso objAttendanceLog.LogRecords(i).Logdate < objshift.ShiftBeginDateTime
                arl.Add(objAttendanceLog.LogRecords(i))
                i += 1
            End While
            ' A pre-shift "in" with no matching "out" is closed by a synthetic "out" at shift
            ' begin. For example, in 08:50 with a 09:00 shift yields 10 minutes before the shift.
            If arl.Count > 0 Then
                If arl(arl.Count - 1).direction = "in" Then
                    Dim objshiftLogs As New logs
                    objshiftLogs.LogDate = objshift.ShiftBeginDateTime
                    objshiftLogs.DeviceId = 2
                    objshiftLogs.Direction = "out"
                    objshiftLogs.DeviceSName = "SE"
                    arl.Add(objshiftLogs)
                End If
            End If
            x = 0
            ' x ends at the index of the first punch later than shift end, or at Count if there is
            ' none.
            While x < objAttendanceLog.LogRecords.Count AndAlso objAttendanceLog.LogRecords(x).Logdate <= objshift.ShiftEndDateTime
                x += 1
            End While
            i = x
            ' When no punch falls at or before shift end, the first record is added here. The loop
            ' below then skips it at i = x = 0 because of the i > 0 test.
            If i = 0 Then
                arlAfter.Add(objAttendanceLog.LogRecords(i))
            End If
            While i < objAttendanceLog.LogRecords.Count
                ' At the first punch after shift end, an "in" before it gets a synthetic "in"
                ' at shift end so overtime counts from shift end. When that earlier punch is
                ' an "out", the punch at x is added alone.
                If i = x Then
                    If i > 0 Then
                        If objAttendanceLog.LogRecords(i - 1).direction = "in" Then
                            Dim objshiftLogs As New logs
                            objshiftLogs.LogDate = objshift.ShiftEndDateTime
                            objshiftLogs.DeviceId = 2
                            objshiftLogs.Direction = "in"
                            objshiftLogs.DeviceSName = "SE"
                            arlAfter.Add(objshiftLogs)
                            arlAfter.Add(objAttendanceLog.LogRecords(i))
                        Else
                            arlAfter.Add(objAttendanceLog.LogRecords(i))
                        End If
                    End If
                Else
                    arlAfter.Add(objAttendanceLog.LogRecords(i))
                End If
                i += 1
            End While

            ' Pairing rule: from each "in", skip any further "in"s, then advance over consecutive
            ' "out"s. Stepping back on the next non-"out" makes the span run from the first "in"
            ' to the last "out" of that run. The search stops at the final record.
            x = 0
            If arl.Count > 0 Then

                For i = 0 To arl.Count - 1
                    If arl(i).direction = "in" Then
                        x = i + 1
                        While x < arl.Count - 1 AndAlso arl(x).direction = "in"
                            x += 1
                        End While
                        While x < arl.Count - 1
                            If Not arl(x).direction = "out" Then
                                x -= 1
                                Exit While
                            End If
                            x += 1
                        End While
                        ' Happens only when the "in" is the last record (x = i + 1 = Count). x is
                        ' pulled back to i, so that lone "in" adds 0 minutes.
                        If x = arl.Count Then
                            x -= 1
                        End If
                        ' The ArrayList items are Object, so .direction and .logdate are resolved
                        ' by late binding. The "in"/"out" comparisons are case-sensitive.
                        PbeforeSft = PbeforeSft + Math.Abs(DateDiff(DateInterval.Minute, CDate(arl(i).logdate), CDate(arl(x).logdate)))
                        ' Setting i to x makes the For loop continue after the consumed pair.
                        i = x
                    End If
                Next
            End If
            If arlAfter.Count > 0 Then
                ' Same pairing applied after shift end. For example, in 08:50, out 18:30 with an
                ' 18:00 end becomes synthetic in 18:00, out 18:30, giving 30 minutes.
                For i = 0 To arlAfter.Count - 1
                    If arlAfter(i).direction = "in" Then
                        x = i + 1
                        While x < arlAfter.Count - 1 AndAlso arlAfter(x).direction = "in"
                            x += 1
                        End While
                        While x < arlAfter.Count - 1
                            If Not arlAfter(x).direction = "out" Then
                                x -= 1
                                Exit While
                            End If
                            x += 1
                        End While
                        If x = arlAfter.Count Then
                            x -= 1
                        End If
                        PAfterSft = PAfterSft + Math.Abs(DateDiff(DateInterval.Minute, CDate(arlAfter(i).logdate), CDate(arlAfter(x).logdate)))
                        i = x
                    End If
                Next
            End If
        End If

        objAttendanceLog.DurationBeforeShiftBegintime = PbeforeSft
        objAttendanceLog.DurationAfterShiftEndtime = PAfterSft

        ' The full break length is subtracted whenever the last punch is after the break end,
        ' regardless of punches inside the break.
        If objCategory.DeductBreakHours = True Then
            If objshift.Break1 = True Then
                If objAttendanceLog.LastPunch > objshift.Break1EndDateTime Then
                    objAttendanceLog.Duration = objAttendanceLog.Duration - Math.Abs(DateDiff(DateInterval.Minute, objshift.Break1BeginDateTime, objshift.Break1EndDateTime))
                End If
            End If
            If objshift.Break2 = True Then
                If objAttendanceLog.LastPunch > objshift.Break2EndDateTime Then
                    objAttendanceLog.Duration = objAttendanceLog.Duration - Math.Abs(DateDiff(DateInterval.Minute, objshift.Break2BeginDateTime, objshift.Break2EndDateTime))
                End If
            End If
        End If
        objAttendanceLog.LateBy = 0
        objAttendanceLog.EarlyBy = 0
        ' The shift's grace time replaces both the late-coming and early-going grace on the
        ' category.
        If objshift.IsGraceTimeApplicable = True Then
            objCategory.GraceTime = objshift.GraceTime
            objCategory.EarlyGoingGraceTime = objshift.GraceTime
        End If
        ' Grace either clears lateness or leaves it whole. With shift 09:00 and first punch 09:10,
        ' grace 10 gives LateBy 0, but grace 5 keeps LateBy 10.
        If objAttendanceLog.FirstPunch > objshift.ShiftBeginDateTime Then
            objAttendanceLog.LateBy = Math.Abs(DateDiff(DateInterval.Minute, objAttendanceLog.FirstPunch, objshift.ShiftBeginDateTime))
            If objCategory.GraceTime >= objAttendanceLog.LateBy Then
                objAttendanceLog.LateBy = 0
            End If
        End If
        ' EarlyBy follows the same rule against shift end and the early-going grace.
        If objAttendanceLog.LastPunch < objshift.ShiftEndDateTime Then
            objAttendanceLog.EarlyBy = Math.Abs(DateDiff(DateInterval.Minute, objAttendanceLog.LastPunch, objshift.ShiftEndDateTime))
            If objCategory.EarlyGoingGraceTime >= objAttendanceLog.EarlyBy Then
                objAttendanceLog.EarlyBy = 0
            End If
        End If

    End Function
    ''' <summary>
    ''' BeginTime is the first punch. EndTime defaults to PunchBeginDuration minutes before the same
    ''' shift's start on the next day. For example, shift begin 09:00 with PunchBeginDuration 120
    ''' gives 07:00 the next day.
    ''' </summary>
    Private Shared Sub GetDayBeginAndEndTime(ByVal GlobalDataset As DataSet, ByVal LocalDataset As DataSet, ByVal objAttendanceLog As AttendenceLogs, ByRef BeginTime As DateTime, ByRef EndTime As DateTime, ByVal PunchBeginDuration As Integer, ByVal ObjShift As Shift)
        BeginTime = objAttendanceLog.FirstPunch
        EndTime = DateAdd(DateInterval.Minute, 1440 - PunchBeginDuration, ObjShift.ShiftBeginDateTime)
        Dim NextDayShiftId As Integer = GetEmployeeAssignedShift(GlobalDataset, LocalDataset, DateAdd(DateInterval.Day, 1, objAttendanceLog.AttendanceDate), objAttendanceLog.EmployeeId)
        ' Shift ids 0 and 1 are skipped, keeping the default end. Any other id is looked up in the
        ' ShiftDetails table.
        If Not NextDayShiftId = 0 And Not NextDayShiftId = 1 Then
            Dim dsShiftDetails As New DataView(GlobalDataset.Tables("ShiftDetails"), "ShiftId= " & NextDayShiftId, "", DataViewRowState.CurrentRows)
            If dsShiftDetails.Count > 0 Then
                Dim NextDate As DateTime = DateAdd(DateInterval.Day, 1, objAttendanceLog.AttendanceDate)
                ' The next date and the shift's BeginTime text are joined and implicitly converted
                ' to a DateTime. EndTime then becomes PunchBeginDuration minutes before the next
                ' day's shift begin.
                Dim NextBeginTime As DateTime = NextDate.ToString("yyyy-MM-dd") + " " + dsShiftDetails(0)("BeginTime")
                EndTime = DateAdd(DateInterval.Minute, -1 * PunchBeginDuration, NextBeginTime)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Reads DurationBeforeShiftBegintime, DurationAfterShiftEndtime, Duration and ShiftDuration
    ''' from the log. Any formula name not listed leaves overtime at 0.
    ''' </summary>
    Private Shared Sub CalculateOT(ByRef objAttendanceLog As AttendenceLogs, ByVal objshift As Shift, ByVal objCategory As Category)
        Dim OverTime As Integer = 0
        Select Case objCategory.OvertimeFormula
            Case "OT Not Applicable"
                OverTime = 0
            Case "Out Punch - Shift End Time"
                If objCategory.ConsiderLatePunch Then
                    OverTime = objAttendanceLog.DurationAfterShiftEndtime
                Else
                    OverTime = 0
                End If

            ' Duration 600 and ShiftDuration 540 give 60. If early punches are not considered and
            ' 30 minutes fell before the shift, the result is 30.
            Case "Total Duration - Shift Hours"
                OverTime = objAttendanceLog.Duration - objAttendanceLog.ShiftDuration
                If Not objCategory.ConsiderEarlyPunch Then
                    OverTime = OverTime - objAttendanceLog.DurationBeforeShiftBegintime
                End If

                If Not objCategory.ConsiderLatePunch Then
                    OverTime = OverTime - objAttendanceLog.DurationAfterShiftEndtime
                End If

            Case "Early Coming + Late Going"
                If objCategory.ConsiderEarlyPunch Then
                    OverTime = objAttendanceLog.DurationBeforeShiftBegintime
                End If
                If objCategory.ConsiderLatePunch Then
                    OverTime = OverTime + objAttendanceLog.DurationAfterShiftEndtime
                End If
        End Select
        ' Excluded early or late minutes are also removed from Duration, independently of the
        ' formula chosen.
        If Not objCategory.ConsiderEarlyPunch Then
            objAttendanceLog.Duration = objAttendanceLog.Duration - objAttendanceLog.DurationBeforeShiftBegintime
        End If
        If Not objCategory.ConsiderLatePunch Then
            objAttendanceLog.Duration = objAttendanceLog.Duration - objAttendanceLog.DurationAfterShiftEndtime
        End If
        ' Overtime below MinOT is dropped, which also turns a negative result into 0 when MinOT is
        ' 0. Accepted overtime is taken out of Duration, so Duration then holds the non-overtime
        ' minutes.
        If OverTime < objCategory.MinOT Then
            objAttendanceLog.OverTime = 0
        Else
            objAttendanceLog.OverTime = OverTime
            objAttendanceLog.Duration = objAttendanceLog.Duration - OverTime
        End If
        ' MaxOT of 0 means no cap. The cap lowers OverTime only, and the minutes already removed
        ' from Duration are not added back.
        If objCategory.MaxOT <> 0 Then
            If objAttendanceLog.OverTime > objCategory.MaxOT Then
                objAttendanceLog.OverTime = objCategory.MaxOT
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds StatusCode as leave code, then present code, then OD code, and sets the Present and
    ''' Absent fractions. It uses the Duration left after CalculateOT.
    ''' </summary>
    Private Shared Sub CalculateStatus(ByRef objAttendenceLog As AttendenceLogs, ByVal objCateogry As Category)
        Dim presentStatusCode As String
        objAttendenceLog.StatusCode = ""
        objAttendenceLog.Status = ""
        Dim leaveStatusCode As String
        Dim odStatusCode As String
        presentStatusCode = "P"
        ' Thresholds are checked in order, and the absent check can override half day. For
        ' example, Duration 200 with HalfDayMins 240 and AbsentDayMins 120 gives ½P and Present
        ' 0.5.
        If objAttendenceLog.Duration > 0 Then
            objAttendenceLog.Status = "Present "
            objAttendenceLog.Present = 1
            If objCateogry.CalculateHalfDay = True Then
                If objAttendenceLog.Duration < objCateogry.HalfDayMins Then
                    presentStatusCode = "½P"
                    objAttendenceLog.Present = 0.5
                    objAttendenceLog.Status = " ½Present "
                End If
            End If

            If objCateogry.CalculateAbsentDay = True Then
                If objAttendenceLog.Duration < objCateogry.AbsentDayMins Then
                    presentStatusCode = "A"
                    objAttendenceLog.Status = "Absent "
                    objAttendenceLog.Present = 0
                End If
            End If

        Else
            presentStatusCode = "A"
            objAttendenceLog.Present = 0
        End If
        odStatusCode = ""

        If objAttendenceLog.IsonSpecialOff = True Then
            odStatusCode = "(" & objAttendenceLog.SpecialOffType & ")"
            objAttendenceLog.Status &= " On OD"
        End If
        leaveStatusCode = ""
        ' Weekly off takes precedence over holiday, and its code is the starting leave code for
        ' the fractional-leave branches below.
        If objAttendenceLog.WeeklyOff = 1 Then
            leaveStatusCode = "WO"
            objAttendenceLog.Status = "WeeklyOff " & objAttendenceLog.Status
        ElseIf objAttendenceLog.Holiday = 1 Then
            leaveStatusCode = "H"
            objAttendenceLog.Status = "Holiday " & objAttendenceLog.Status
        End If

        ' A full-day leave replaces the WO/H code and clears WeeklyOff and Holiday. Absent is then
        ' computed below, as 1 - 0 - 1 = 0 when nobody punched.
        If objAttendenceLog.IsOnLeave = True And objAttendenceLog.LeaveDuration = 1 Then
            leaveStatusCode = objAttendenceLog.LeaveType
            objAttendenceLog.Status &= " On Leave(" & objAttendenceLog.LeaveType & ")"
            objAttendenceLog.WeeklyOff = 0 ' For Absent Days leave Shouild not considered
            objAttendenceLog.Holiday = 0
        ElseIf objAttendenceLog.LeaveDuration = 0.5 Then
            objAttendenceLog.Status &= " On Leave(½" & objAttendenceLog.LeaveType & ")"
            leaveStatusCode &= "½" & objAttendenceLog.LeaveType
        ElseIf objAttendenceLog.LeaveDuration = 0.25 Then
            objAttendenceLog.Status &= " On Leave(¼" & objAttendenceLog.LeaveType & ")"
            leaveStatusCode &= "¼" & objAttendenceLog.LeaveType
        ElseIf objAttendenceLog.LeaveDuration = 0.75 Then
            objAttendenceLog.Status &= " On Leave(¾" & objAttendenceLog.LeaveType & ")"
            leaveStatusCode &= "¾" & objAttendenceLog.LeaveType
        End If
        ' An absent day shows only leave/off codes plus OD, or "A" when there is none. Otherwise
        ' the codes are joined, e.g. half leave CL with a half-present day gives "½CL½P".
        If presentStatusCode = "A" Then
            If leaveStatusCode = "" Then
                objAttendenceLog.StatusCode = presentStatusCode & odStatusCode
                objAttendenceLog.Status = "Absent"
                If odStatusCode <> "" Then
                    objAttendenceLog.Status &= " On OD"
                End If
            Else
                objAttendenceLog.StatusCode = leaveStatusCode & odStatusCode
            End If
        Else
            objAttendenceLog.StatusCode = leaveStatusCode & presentStatusCode & odStatusCode
        End If
        ' On weekly offs and holidays Absent is not recomputed and keeps its existing value. It is
        ' only floored at 0 below. For example, Present 0.5 with LeaveDuration 0.5 gives 0.
        If Not (objAttendenceLog.WeeklyOff = 1 Or objAttendenceLog.Holiday = 1) Then
            objAttendenceLog.Absent = 1 - objAttendenceLog.Present - objAttendenceLog.LeaveDuration
        End If
        If objAttendenceLog.Absent <= 0 Then
            objAttendenceLog.Absent = 0
        End If
    End Sub

    ''' <summary>
    ''' Splits the shift into up to three periods around breaks and stores GetPeriodStatus for each
    ''' in P1Status, P2Status and P3Status. Break2 is used only when Break1 is set.
    ''' </summary>
    Private Shared Sub CalcultatePeriodStatus(ByRef objAttendenceLogs As AttendenceLogs, ByVal objShift As Shift, ByVal objCategory As Category)
        ' 1900-01-01 marks a period boundary that was never set. Periods still holding it are
        ' skipped, leaving their status fields untouched.
        Dim P1BeginDateTime As DateTime = "1900-01-01"
        Dim P1EndDateTime As DateTime = "1900-01-01"
        Dim P2BeginDateTime As DateTime = "1900-01-01"
        Dim P2EndDateTime As DateTime = "1900-01-01"
        Dim P3BeginDateTime As DateTime = "1900-01-01"
        Dim P3EndDateTime As DateTime = "1900-01-01"
        P1BeginDateTime = objShift.ShiftBeginDateTime
        P1EndDateTime = objShift.ShiftEndDateTime
        If objShift.Break1 = True Then
            ' Each period ends one second before the break that follows it, so a punch at the
            ' exact break start is not counted in the earlier period.
            P1EndDateTime = DateAdd(DateInterval.Second, -1, objShift.Break1BeginDateTime)
            P2BeginDateTime = objShift.Break1EndDateTime
            P2EndDateTime = objShift.ShiftEndDateTime
            If objShift.Break2 = True Then
                P2EndDateTime = DateAdd(DateInterval.Second, -1, objShift.Break2BeginDateTime)
                P3BeginDateTime = objShift.Break2EndDateTime
                P3EndDateTime = objShift.ShiftEndDateTime
            End If
        End If
        If P1BeginDateTime <> "1900-01-01" And P1EndDateTime <> "1900-01-01" Then
            objAttendenceLogs.P1Status = GetPeriodStatus(objAttendenceLogs, P1BeginDateTime, P1EndDateTime, objCategory)
        End If
        If P2BeginDateTime <> "1900-01-01" And P2EndDateTime <> "1900-01-01" Then
            objAttendenceLogs.P2Status = GetPeriodStatus(objAttendenceLogs, P2BeginDateTime, P2EndDateTime, objCategory)
        End If
        If P3BeginDateTime <> "1900-01-01" And P3EndDateTime <> "1900-01-01" Then
            objAttendenceLogs.P3Status = GetPeriodStatus(objAttendenceLogs, P3BeginDateTime, P3EndDateTime, objCategory)
        End If
    End Sub

End Class
