' Builds one employee's attendance record for a single day from in-memory DataSets.
' IntialializeAttendanceLogs must run first: it resets the AttendenceLogs object, reads the
' previous day's record and punches, settles the shift (assigned, carried over, or matched to the
' first punch), and sets the weekly off, holiday, special entry and leave flags.
' ProcessAttendanceLogs then loads category and shift rules and collects the day's punches inside
' a computed window. From them it derives duration, overtime and status, then applies half-day,
' holiday and out-time adjustments. GlobalDataSet supplies shared masters and settings.
' LocalDataset supplies the employee's own tables, and only the first row of
' Employee&CategoryDetails is treated as the current employee.
Option Strict Off
Option Explicit On
Imports eTimeTrackLiteLibrary
Imports eTimeTrackLiteLibrary.Utilities
Imports eTimeTrackLiteLibrary.Data.Master
Imports System.Data.OleDb

Partial Public Class CalculateAttendenceManagement
    Inherits DatabaseConnection

#Region "Class Variables"

#End Region

#Region "Public Function"

    ''' <summary>
    ''' Fills ObjAttendanceLog in place for its AttendanceDate and EmployeeId, which the caller must
    ''' set beforehand. It opens the connection with setupDB at the start and closes it with
    ''' UnloadDB(False) at the end.
    ''' </summary>
    Public Shared Sub IntialializeAttendanceLogs(ByRef ObjAttendanceLog As AttendenceLogs, ByVal GlobalDataSet As DataSet, ByVal LocalDataset As DataSet)
        setupDB()
        Dim PreDaylogRecordDataview As DataView
        Dim PrevDayEndTime As DateTime
        Dim WorkingPrevDayShiftId As Integer
        Dim CompanyId As Integer
        Dim holigroupid As Integer
        Dim shiftgroupid As Integer
        ' CompanyId is read unguarded, but the shift group and holiday group reads are wrapped. If
        ' those columns fail to convert, the values stay 0 and -1, so no group-based shift
        ' matching or group holiday match happens.
        CompanyId = LocalDataset.Tables("Employee&CategoryDetails").Rows(0)("CompanyId")
        holigroupid = -1
        Try
            shiftgroupid = LocalDataset.Tables("Employee&CategoryDetails").Rows(0)("ShiftGroupId")
        Catch ex As Exception
        End Try
        Try
            holigroupid = LocalDataset.Tables("Employee&CategoryDetails").Rows(0)("HolidayGroup")
        Catch ex As Exception
        End Try

        ObjAttendanceLog.EmployeeCode = LocalDataset.Tables("Employee&CategoryDetails").Rows(0)("EmployeeCodeInDevice")
        ObjAttendanceLog.DOJ = LocalDataset.Tables("Employee&CategoryDetails").Rows(0)("DOJ")
        ' A missing date of relieving, or one on or before 1900-01-01, becomes the far-future
        ' 3000-01-01 so that date comparisons treat the employee as still employed.
        ObjAttendanceLog.DOR = CDate("3000-01-01")
        If IsDBNull(LocalDataset.Tables("Employee&CategoryDetails").Rows(0)("DOR")) Then
            ObjAttendanceLog.DOR = CDate("3000-01-01")
        Else
            ObjAttendanceLog.DOR = LocalDataset.Tables("Employee&CategoryDetails").Rows(0)("DOR")
            If (ObjAttendanceLog.DOR <= CDate("1900-01-01")) Then
                ObjAttendanceLog.DOR = CDate("3000-01-01")
            End If
        End If
        ' The 1900-01-01 date serves as the "no value" sentinel for every punch time. Later code
        ' tests FirstPunch against it to decide whether any punch exists.
        ObjAttendanceLog.Duration = 0
        ObjAttendanceLog.FirstPunch = CDate("1900-01-01")
        ObjAttendanceLog.InTime = CDate("1900-01-01")
        ObjAttendanceLog.OutTime = CDate("1900-01-01")
        ObjAttendanceLog.lastPunch = CDate("1900-01-01")
        ObjAttendanceLog.IsOnLeave = 0
        ObjAttendanceLog.IsonSpecialOff = 0
        ObjAttendanceLog.Holiday = 0
        ObjAttendanceLog.WeeklyOff = 0
        ObjAttendanceLog.PunchRecords = ""
        ObjAttendanceLog.IsonSpecialOff = 0
        ObjAttendanceLog.IsMissedOutPunch = False
        WorkingPrevDayShiftId = 0

        PrevDayEndTime = DateAdd(DateInterval.Day, -1, ObjAttendanceLog.AttendanceDate).ToString("yyyy-MM-dd") & " 23:59:59"
        ObjAttendanceLog.OverTimeE = -1
        ObjAttendanceLog.AttendanceLogId = 0
        ObjAttendanceLog.PrevdayIsAbsent = False
        ObjAttendanceLog.IsPreDayMarkAsAbsent = False
        ' Looks up the previous day's saved record, if any. Its shift, out time, absent, late and
        ' off/holiday values drive carry-over decisions below.
        PreDaylogRecordDataview = New DataView(LocalDataset.Tables("AttendanceLogs"), "AttendanceDate = #" & DateAdd(DateInterval.Day, -1, ObjAttendanceLog.AttendanceDate).ToString("yyyy-MM-dd") & "#", "", DataViewRowState.CurrentRows)
        If PreDaylogRecordDataview.Count > 0 Then
            WorkingPrevDayShiftId = PreDaylogRecordDataview.Item(0)("ShiftId")
            If CDate(PreDaylogRecordDataview.Item(0)("OutTime")).ToString("yyyy-MM-dd") <> "1900-01-01" Then PrevDayEndTime = PreDaylogRecordDataview.Item(0)("OutTime")
            If CInt(PreDaylogRecordDataview.Item(0)("Absent")) = 1 Then ObjAttendanceLog.PrevdayIsAbsent = True Else ObjAttendanceLog.PrevdayIsAbsent = False

            ' Increments the shared ContinousLateCount once for each processed day whose previous
            ' day had a positive LateBY.
            If CInt(PreDaylogRecordDataview.Item(0)("LateBY")) > 0 Then ContinousLateCount = ContinousLateCount + 1

            ' Flags the previous day when it was a weekly off or holiday and present was 0.
            ' ProcessAttendanceLogs clears this flag again unless the category marks such days by
            ' the previous day.
            If ((CInt(PreDaylogRecordDataview.Item(0)("Weeklyoff")) = 1 Or CInt(PreDaylogRecordDataview.Item(0)("Holiday")) = 1) And CDbl(PreDaylogRecordDataview.Item(0)("present")) = 0) Then ObjAttendanceLog.IsPreDayMarkAsAbsent = True Else ObjAttendanceLog.IsPreDayMarkAsAbsent = False
        End If
        ' Collects in-direction or blank-direction punches after PrevDayEndTime up to 23:59:59 on
        ' the attendance date, oldest first. For example, if the previous night shift stored an
        ' OutTime of 06:10, a punch at exactly 06:10 is excluded and one at 06:11 is included.
        Dim LogrecordDataview As New DataView(LocalDataset.Tables("LogRecords"), "(logDate > #" & PrevDayEndTime.ToString("yyyy-MM-dd HH:mm:ss") & "# and logDate <= #" & CDate(ObjAttendanceLog.AttendanceDate & " 23:59:59 ").ToString("yyyy-MM-dd HH:mm:ss") & "#) and (Direction='in' or Direction='' )", "LogDate asc", DataViewRowState.CurrentRows)

        If LogrecordDataview.Count > 0 Then
            ObjAttendanceLog.FirstPunch = LogrecordDataview(0).Item("Logdate")
        End If

        ' Shift 0 afterwards means nothing is assigned, which triggers the carry-over rule and
        ' then the first-punch matching further down.
        ObjAttendanceLog.ShiftId = GetEmployeeAssignedShift(GlobalDataSet, LocalDataset, ObjAttendanceLog.AttendanceDate, ObjAttendanceLog.EmployeeId)

        If CBool(GlobalDataSet.Tables("MasterSettings").Rows(0)("IsAutoShift")) = False Then
            ' When auto shift is off, an unassigned day inherits the previous day's shift, but
            ' only if that shift id is above 4.
            If ObjAttendanceLog.ShiftId = 0 And WorkingPrevDayShiftId > 4 Then
                ObjAttendanceLog.ShiftId = WorkingPrevDayShiftId
            End If
        End If

        ' Shift id 1 forces a weekly off. Because this is an ElseIf chain, a day matching
        ' WeeklyOff1 is never also tested against WeeklyOff2.
        If ObjAttendanceLog.ShiftId = 1 Then
            ObjAttendanceLog.WeeklyOff = 1
        ElseIf ObjAttendanceLog.AttendanceDate.DayOfWeek = LocalDataset.Tables("Employee&CategoryDetails").Rows(0)("WeeklyOff1") Then

            If CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0)("SundayWeeklyOff")) = True Then
                ObjAttendanceLog.WeeklyOff = 1
            End If
        ElseIf ObjAttendanceLog.AttendanceDate.DayOfWeek = LocalDataset.Tables("Employee&CategoryDetails").Rows(0)("WeeklyOff2") Then

            Dim IsSaturdayWeeklyOff As Boolean
            Dim WeekNumber As String
            Dim SaturdayRecords As String

            IsSaturdayWeeklyOff = LocalDataset.Tables("Employee&CategoryDetails").Rows(0)("SaturdayWeeklyOff")
            If IsSaturdayWeeklyOff = True Then

                SaturdayRecords = LocalDataset.Tables("Employee&CategoryDetails").Rows(0)("whichSaturday")

                WeekNumber = CommonFunctions.CalculateWeekNumberForAtt(ObjAttendanceLog.AttendanceDate)


                ' whichSaturday holds comma-terminated week numbers. For example, with "2,4," and
                ' a computed week number "4", the check finds "4," and the day becomes a weekly
                ' off.
                If SaturdayRecords.Contains(WeekNumber & ",") Then
                    ObjAttendanceLog.WeeklyOff = 1
                End If
            End If
        End If

        ' Holidays are checked only when the day is not already a weekly off, so at most one of
        ' the two flags is set here.
        If ObjAttendanceLog.WeeklyOff = 0 Then

            If LocalDataset.Tables("HolidayDetails").Rows.Count > 0 Then
                Dim holirowitem As Integer
                Dim holiday As String
                Dim erryOnholiday As Exception
                holirowitem = 0
                While LocalDataset.Tables("HolidayDetails").Rows.Count > holirowitem
                    holiday = ""
                    Try
                        holiday = Trim(LocalDataset.Tables("HolidayDetails").Rows(holirowitem).Item("HolidayGroups"))
                    Catch erryOnholiday
                    End Try
                    ' A row with a HolidayGroups list applies when the employee's holiday group id
                    ' appears in it after spaces are removed; "1, 3" matches group 3. A row
                    ' without a list applies by company: the same CompanyId, or 0 for every
                    ' company. The first matching row ends the scan.
                    If holiday <> "" Then
                        If Array.IndexOf(Split(Replace(holiday, " ", ""), ","), CStr(holigroupid)) >= 0 Then

                            ObjAttendanceLog.Holiday = 1
                            Exit While
                        End If
                    Else

                        If LocalDataset.Tables("HolidayDetails").Rows(holirowitem).Item("CompanyId") = CompanyId Or CInt(LocalDataset.Tables("HolidayDetails").Rows(holirowitem).Item("CompanyId")) = 0 Then
                            ObjAttendanceLog.Holiday = 1
                            Exit While
                        End If
                    End If

                    holirowitem = holirowitem + 1
                End While
            End If
        End If
        ' Matches a shift to the first punch only when none was assigned or carried over. With no
        ' punch, FirstPunch is the 1900 sentinel, over a century from any begin time, so no
        ' difference falls below the starting 1,000,000 minutes and ShiftId stays 0.
        If ObjAttendanceLog.ShiftId = 0 Then
            Dim shiftrow As Integer
            Dim MinDiff As Integer
            shiftrow = 0
            MinDiff = 1000000

            ' OrderDv has no table unless a shift group is set. Otherwise control falls to the
            ' full ShiftDetails scan in the Else branch.
            Dim OrderDv As New DataView
            If shiftgroupid <> 0 Then

                OrderDv = New DataView(GlobalDataSet.Tables("ShiftGroupShifts"), "ShiftGroupId = " & shiftgroupid, "", DataViewRowState.CurrentRows)


            End If

            If OrderDv.Count > 0 Then

                While shiftrow <> OrderDv.Count

                    Dim GroupShiftid As Integer
                    GroupShiftid = 0

                    Try
                        GroupShiftid = OrderDv(shiftrow).Item("ShiftId")
                    Catch ex As Exception
                    End Try

                    Dim ShiftDetails As New DataView(GlobalDataSet.Tables("ShiftDetails"), "ShiftId = " & GroupShiftid, "", DataViewRowState.CurrentRows)


                    If ShiftDetails.Count = 1 Then
                        Dim mindif As Integer
                        ' mindif is in minutes. Group shifts match on either side of the begin
                        ' time and add no punch-begin tolerance.
                        mindif = Math.Abs(DateDiff(DateInterval.Minute, ObjAttendanceLog.FirstPunch, ObjAttendanceLog.AttendanceDate.ToString("yyyy-MM-dd") + " " + ShiftDetails.Item(0).Item("BeginTime")))
                        ' Strict less-than keeps the earlier row when two shifts are equally close
                        ' to the first punch.
                        If mindif < MinDiff Then
                            ObjAttendanceLog.ShiftId = ShiftDetails.Item(0).Item("ShiftId")
                            MinDiff = mindif
                        End If
                    End If
                    shiftrow = shiftrow + 1
                End While
            Else

                ' Without a shift group, each shift's window opens at its begin time minus its
                ' PunchBeginDuration, or minus the master setting when the shift's value is null
                ' or 0. A punch before a shift's window cannot select that shift, and shift id 2
                ' is never chosen here.
                While shiftrow <> GlobalDataSet.Tables("ShiftDetails").Rows.Count
                    Dim PunchBeginDuration As Integer
                    Dim ShiftBeginTime As DateTime
                    PunchBeginDuration = 0
                    If Not IsDBNull(GlobalDataSet.Tables("ShiftDetails").Rows(shiftrow).Item("PunchBeginDuration")) Then
                        PunchBeginDuration = GlobalDataSet.Tables("ShiftDetails").Rows(shiftrow).Item("PunchBeginDuration")
                    End If
                    If PunchBeginDuration = 0 Then
                        PunchBeginDuration = GlobalDataSet.Tables("MasterSettings").Rows(0)("PunchBeginDuration")
                    End If

                    ShiftBeginTime = ObjAttendanceLog.AttendanceDate.ToString("yyyy-MM-dd") + " " + GlobalDataSet.Tables("ShiftDetails").Rows(shiftrow).Item("BeginTime")
                    ShiftBeginTime = ShiftBeginTime.AddMinutes(-1 * PunchBeginDuration)
                    Dim mindif As Integer
                    ' Example: begin 09:00 with 30 minutes gives a window start of 08:30. A punch
                    ' at 08:45 scores 15 and beats an 08:00 shift whose window start of 07:30
                    ' scores 75. A punch at 08:20 cannot pick the 09:00 shift.
                    mindif = Math.Abs(DateDiff(DateInterval.Minute, ObjAttendanceLog.FirstPunch, ShiftBeginTime))

                    If mindif < MinDiff And ObjAttendanceLog.FirstPunch >= ShiftBeginTime Then
                        If Not (GlobalDataSet.Tables("ShiftDetails").Rows(shiftrow).Item("ShiftId") = 2) Then
                            ObjAttendanceLog.ShiftId = GlobalDataSet.Tables("ShiftDetails").Rows(shiftrow).Item("ShiftId")
                            MinDiff = mindif
                        End If
                    End If

                    shiftrow = shiftrow + 1
                End While
            End If

        End If

        Dim logDataview As DataView
        ' If a record already exists for this date, its OverTimeE and AttendanceLogId are kept;
        ' otherwise they stay -1 and 0.
        logDataview = New DataView(LocalDataset.Tables("AttendanceLogs"), "AttendanceDate = #" & ObjAttendanceLog.AttendanceDate.ToString("yyyy-MM-dd") & "#", "", DataViewRowState.CurrentRows)

        If logDataview.Count > 0 Then
            ObjAttendanceLog.OverTimeE = logDataview(0).Item("OverTimeE")
            ObjAttendanceLog.AttendanceLogId = logDataview(0).Item("AttendanceLogId")
        End If

        ' Only the first special entry row is used, and only if approved. It sets IsonSpecialOff
        ' to -1, with a null Remarks becoming "" and a null Duration becoming "0".
        If LocalDataset.Tables("SpecialEntriesDetails").Rows.Count > 0 Then
            If CBool(LocalDataset.Tables("SpecialEntriesDetails").Rows(0).Item("IsApproved")) = True Then
                ObjAttendanceLog.IsonSpecialOff = -1
                ObjAttendanceLog.SpecialOffType = LocalDataset.Tables("SpecialEntriesDetails").Rows(0).Item("SpecialType")

                If IsDBNull(LocalDataset.Tables("SpecialEntriesDetails").Rows(0).Item("Remarks")) Then
                    ObjAttendanceLog.SpecialOffRemark = ""
                Else
                    ObjAttendanceLog.SpecialOffRemark = LocalDataset.Tables("SpecialEntriesDetails").Rows(0).Item("Remarks")
                End If

                If IsDBNull(LocalDataset.Tables("SpecialEntriesDetails").Rows(0).Item("Duration")) Then
                    ObjAttendanceLog.SpecialOffDuration = "0"
                Else
                    ObjAttendanceLog.SpecialOffDuration = LocalDataset.Tables("SpecialEntriesDetails").Rows(0).Item("Duration")
                End If

            End If
        End If


        ' An approved leave sets IsOnLeave to -1 and converts LeaveStatus into a day fraction. A
        ' LeaveStatus outside the four listed values leaves LeaveDuration unchanged. An unapproved
        ' leave resets both IsOnLeave and LeaveDuration to 0.
        If LocalDataset.Tables("LeaveEntriesDetails").Rows.Count > 0 Then
            If CBool(LocalDataset.Tables("LeaveEntriesDetails").DefaultView(0).Item("IsApproved")) = True Then
                ObjAttendanceLog.IsOnLeave = -1
                ObjAttendanceLog.LeaveType = LocalDataset.Tables("LeaveEntriesDetails").Rows(0).Item("LeaveTypeSName")
                ObjAttendanceLog.LeaveRemarks = LocalDataset.Tables("LeaveEntriesDetails").Rows(0).Item("Remarks")
                ObjAttendanceLog.LeaveTypeId = LocalDataset.Tables("LeaveEntriesDetails").Rows(0).Item("LeaveTypeId")
                Select Case CStr(LocalDataset.Tables("LeaveEntriesDetails").Rows(0).Item("LeaveStatus"))
                    Case "FullDay"
                        ObjAttendanceLog.LeaveDuration = 1
                    Case "HalfDay"
                        ObjAttendanceLog.LeaveDuration = 0.5
                    Case "QuarterDay"
                        ObjAttendanceLog.LeaveDuration = 0.25
                    Case "3/4Day"
                        ObjAttendanceLog.LeaveDuration = 0.75
                End Select
            Else
                ObjAttendanceLog.IsOnLeave = 0
                ObjAttendanceLog.LeaveDuration = 0
            End If
        End If

        UnloadDB(False)
    End Sub

    ''' <summary>
    ''' Expects ObjAttendanceLog already prepared by IntialializeAttendanceLogs, since it relies on
    ''' the FirstPunch, ShiftId, Holiday and WeeklyOff values set there.
    ''' </summary>
    Public Shared Sub ProcessAttendanceLogs(ByRef ObjAttendanceLog As AttendenceLogs, ByVal GlobalDataSet As DataSet, ByVal LocalDataset As DataSet)
        Dim ObjCategory As New Category
        Dim ObjShift As New Shift
        Dim DayBeginTime As DateTime, DayEndTime As DateTime
        Dim tolerance As Integer
        Dim MinDiffBetweenTwoPunch As Integer
        Dim erry As Exception
        Dim ErryCode As Integer
        ObjShift.ShiftId = ObjAttendanceLog.ShiftId
        LoadCategoryDetails(LocalDataset, ObjCategory)
        ObjAttendanceLog.IsMarkAsAbsentIfBothPreAndSuffixDayAbsent = ObjCategory.MarkWOandHAsBothDayAbsent
        ObjAttendanceLog.MarkWOandHAsAbsent = ObjCategory.MarkWOandHAsAbsent
        ObjAttendanceLog.MarkAsAbsentForContiousdays = ObjCategory.MarkAsAbsentForLate

        ' Drops the previous-day absence flag set during initialization unless the category
        ' enables marking off days by the previous day.
        If ObjCategory.MarkWOandHAsPreDayAbsent = False Then ObjAttendanceLog.IsPreDayMarkAsAbsent = False
        If (ObjCategory.MarkAsAbsentForLate = True) Then
            ObjAttendanceLog.ContiousLateDays = ObjCategory.ContiousLateDay
            ObjAttendanceLog.AbsentDayType = ObjCategory.AbsentDayType

        End If

        ' Punch-based work runs only when initialization found a first punch. Otherwise the method
        ' goes straight to CalculateStatus with Present still at its existing value.
        If ObjAttendanceLog.FirstPunch <> CDate("1900-01-01") Then
            Try
                GetShiftDetails(GlobalDataSet, ObjAttendanceLog, ObjShift)

                ' On the shift's partial weekday, the category's half-day and absent rules switch
                ' to their P-variants, break hours are not deducted, and the shift uses the
                ' partial begin and end. If begin is later than end, the end moves to the next
                ' day; for example, 22:00 to 06:00 ends at 06:00 the following day.
                If ObjShift.IsPartialDayApplicable = True Then
                    If ObjAttendanceLog.AttendanceDate.DayOfWeek = ObjShift.PartialDay Then

                        ObjCategory.CalculateHalfDay = ObjCategory.PCalculateHalfDay
                        ObjCategory.CalculateAbsentDay = ObjCategory.PCalculateAbsentDay
                        ObjCategory.DeductBreakHours = False
                        ObjCategory.AbsentDayMins = ObjCategory.PAbsentDayMins
                        ObjCategory.HalfDayMins = ObjCategory.PHalfDayMins

                        ObjShift.ShiftBeginDateTime = ObjAttendanceLog.AttendanceDate & " " & ObjShift.PartialDayBeginTime

                        If ObjShift.PartialDayBeginTime > ObjShift.PartialDayEndTime Then
                            ObjShift.ShiftEndDateTime = DateAdd(DateInterval.Day, 1, ObjAttendanceLog.AttendanceDate) & " " & ObjShift.PartialDayEndTime
                        Else
                            ObjShift.ShiftEndDateTime = ObjAttendanceLog.AttendanceDate & " " & ObjShift.PartialDayEndTime
                        End If
                    End If

                End If
            Catch erry
                ' Any failure while loading shift details or applying partial-day settings is
                ' swallowed. Processing then continues with whatever ObjShift already holds.
                ErryCode = 0
            End Try
            ObjAttendanceLog.Present = 1
            ' The punch-begin tolerance comes from the shift when non-zero and otherwise from the
            ' master settings, the same fallback used in shift matching.
            If ObjShift.PunchBeginDuration <> 0 Then
                tolerance = ObjShift.PunchBeginDuration
            Else
                tolerance = GlobalDataSet.Tables("MasterSettings").Rows(0)("PunchBeginDuration")
            End If

            GetDayBeginAndEndTime(GlobalDataSet, LocalDataset, ObjAttendanceLog, DayBeginTime, DayEndTime, tolerance, ObjShift)

            ' A non-zero punchEndDuration replaces the computed day end with the shift end plus
            ' that many minutes. For example, a shift ending at 18:00 with 120 minutes accepts
            ' punches until 20:00.
            If Not (ObjShift.punchEndDuration = 0) Then DayEndTime = DateAdd(DateInterval.Minute, ObjShift.punchEndDuration, ObjShift.ShiftEndDateTime)
            MinDiffBetweenTwoPunch = GlobalDataSet.Tables("MasterSettings").Rows(0)("MinDiffBetweenTwoPunch")
            GetPunchRecords(LocalDataset, ObjAttendanceLog, DayBeginTime, DayEndTime, MinDiffBetweenTwoPunch, ObjCategory, ObjShift)
            CalcultatePeriodStatus(ObjAttendanceLog, ObjShift, ObjCategory)

            If ObjAttendanceLog.LogRecords.Count > 0 Then

                ' Duration adjustment and overtime are skipped on holidays and weekly offs. Those
                ' days' hours are moved to overtime after the status step instead.
                If Not (ObjAttendanceLog.Holiday = 1 Or ObjAttendanceLog.WeeklyOff = 1) Then
                    AdjustDurationAccordingToShiftDetails(ObjAttendanceLog, ObjShift, ObjCategory)
                    CalculateOT(ObjAttendanceLog, ObjShift, ObjCategory)
                End If

            End If


        End If
        ' Status is computed even when no punch was found, so absent days also receive a status.
        CalculateStatus(ObjAttendanceLog, ObjCategory)

        ' The comparison is exact, trailing space included, so only that status value is eligible.
        ' A late arrival beyond the category's minutes moves half a day from Present to Absent;
        ' for example, 1 and 0 become 0.5 and 0.5.
        If ObjAttendanceLog.Status = "Present " Then

            If ObjCategory.ChkMarkHalfDayLate = True Then
                If Convert.ToInt16(ObjAttendanceLog.LateBy) > Convert.ToInt16(ObjCategory.MarkHalfDayLateMins) Then
                    ObjAttendanceLog.Absent = ObjAttendanceLog.Absent + 0.5
                    ObjAttendanceLog.Present = ObjAttendanceLog.Present - 0.5
                    ObjAttendanceLog.Status = "½Present"
                    ObjAttendanceLog.StatusCode = "½P"
                End If
            End If

        End If
        ' Because the late rule above changes Status to "½Present", early going cannot take off a
        ' second half day when the late rule has already applied.
        If ObjAttendanceLog.Status = "Present " Then
            If ObjCategory.ChkMarkEarlyGoing = True Then
                If Convert.ToInt16(ObjAttendanceLog.EarlyBy) > Convert.ToInt16(ObjCategory.MarkHalfDayEarlyGoingMins) Then
                    ObjAttendanceLog.Absent = ObjAttendanceLog.Absent + 0.5
                    ObjAttendanceLog.Present = ObjAttendanceLog.Present - 0.5
                    ObjAttendanceLog.Status = "½Present"
                    ObjAttendanceLog.StatusCode = "½P"
                End If

            End If
        End If

        ' On holidays and weekly offs, worked duration becomes overtime and Duration is zeroed,
        ' unless the category's formula is "OT Not Applicable", in which case overtime is 0 and
        ' Duration is left as is.
        If ObjAttendanceLog.Holiday = 1 Or ObjAttendanceLog.WeeklyOff = 1 Then

            If ObjCategory.OvertimeFormula = "OT Not Applicable" Then
                ObjAttendanceLog.OverTime = 0
            Else
                ObjAttendanceLog.OverTime = ObjAttendanceLog.Duration
                ObjAttendanceLog.Duration = 0
            End If

        End If
        ' A shift still unresolved at this point is stored as shift id 3.
        If ObjAttendanceLog.ShiftId = 0 Then ObjAttendanceLog.ShiftId = 3
        ' If a later log record exists than the computed OutTime, the out time and its device are
        ' moved to that record.
        If ObjAttendanceLog.OutTime < ObjAttendanceLog.LastLogRecord Then
            ObjAttendanceLog.OutTime = ObjAttendanceLog.LastLogRecord
            ObjAttendanceLog.OutDeviceId = ObjAttendanceLog.LastLogRecordDevice
        End If
    End Sub

#End Region

#Region "Private Function"

#End Region


End Class
