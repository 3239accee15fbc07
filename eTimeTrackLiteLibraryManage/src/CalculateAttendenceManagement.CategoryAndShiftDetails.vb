' Copies attendance-rule settings and shift timings out of DataSets into Category and Shift
' objects for the attendance calculation. LoadCategoryDetails reads the first row of the
' "Employee&CategoryDetails" table and sets flags, minute thresholds and formulas. GetShiftDetails
' filters the "ShiftDetails" table by the shift id already set on objShift. It turns stored times
' into 24-hour "HH:mm" strings, then into full date-times on the attendance log's date, moving the
' shift end and breaks to the next day when a time comparison shows they cross midnight. Both
' routines write into the objects passed to them.
Imports eTimeTrackLiteLibrary.Data.Master

Partial Public Class CalculateAttendenceManagement
    Inherits DatabaseConnection
    ''' <summary>
    ''' Only row 0 is read, so the table must exist and hold at least one row or Rows(0) throws.
    ''' Columns converted with CBool or CInt and no DBNull check throw InvalidCastException when the
    ''' stored value is DBNull, which stops the whole load.
    ''' </summary>
    Private Shared Sub LoadCategoryDetails(ByVal LocalDataset As DataSet, ByRef objCategory As Category)
        objCategory.CategoryFName = LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("CategoryFName")
        objCategory.CategorySName = LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("CategorySName")
        objCategory.ConsiderEarlyPunch = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("ConsiderEarlyPunch"))
        objCategory.ConsiderFirstLastPunch = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("ConsiderFirstLastPunch"))
        objCategory.ConsiderLatePunch = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("ConsiderLatePunch"))
        objCategory.DeductBreakHours = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("DeductBreakHours"))
        objCategory.GraceTime = CInt(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("GraceTime"))
        objCategory.HalfDayMins = CInt(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("HalfDayMins"))
        ' This column is converted through its string form, unlike its neighbours, so CInt parses
        ' text here rather than converting the raw value.
        objCategory.AbsentDayMins = CInt(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("AbsentDayMins").ToString)
        objCategory.MinOT = CInt(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("MinOT"))
        objCategory.SaturdayWeeklyOff = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("SaturdayWeeklyOff"))
        objCategory.OvertimeFormula = LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("OTFormula")
        objCategory.SundayWeeklyOff = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("SundayWeeklyOff"))
        objCategory.WhichSaturday = LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("WhichSaturday")
        objCategory.CalculateHalfDay = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("CalculateHalfDay"))
        objCategory.CalculateAbsentDay = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("CalculateAbsentDay"))
        objCategory.TransferHPintoCompOff = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("TransferHPintoCompOff"))
        objCategory.TransferWOPintoCompOff = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("TransferWOPintoCompOff"))
        objCategory.ForMissedPunch = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("ForMissedPunch"))
        objCategory.MarkWOandHAsAbsent = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("MarkWOandHAsAbsent"))
        objCategory.MarkWOandHAsPreDayAbsent = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("MarkWOandHAsPreDayAbsent"))
        ' The nullable columns from here on default to False or 0 when DBNull, so categories that
        ' lack these settings still load.
        If IsDBNull(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("MarkHalfDayForLate")) Then
            objCategory.ChkMarkHalfDayLate = False
        Else
            objCategory.ChkMarkHalfDayLate = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("MarkHalfDayForLate"))
        End If
        If IsDBNull(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("MarkHalfDayForEarlyGoing")) Then
            objCategory.ChkMarkEarlyGoing = False
        Else
            objCategory.ChkMarkEarlyGoing = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("MarkHalfDayForEarlyGoing"))
        End If
        If IsDBNull(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("HalfDayLateByMins")) Then
            objCategory.MarkHalfDayLateMins = 0
        Else
            objCategory.MarkHalfDayLateMins = CInt(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("HalfDayLateByMins"))
        End If
        If IsDBNull(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("HalfDayEarlyGoingMins")) Then
            objCategory.MarkHalfDayEarlyGoingMins = 0
        Else
            objCategory.MarkHalfDayEarlyGoingMins = CInt(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("HalfDayEarlyGoingMins"))
        End If
        If IsDBNull(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("MarkWOandHAsBothDayAbsent")) Then
            objCategory.MarkWOandHAsBothDayAbsent = False
        Else
            objCategory.MarkWOandHAsBothDayAbsent = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("MarkWOandHAsBothDayAbsent"))
        End If
        ' ContiousLateDay and AbsentDayType are read only when late marking is on; otherwise they
        ' keep whatever value the object already had.
        objCategory.MarkAsAbsentForLate = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("MarkAsAbsentForLate"))
        If objCategory.MarkAsAbsentForLate Then
            objCategory.ContiousLateDay = CInt(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("ContiousLateDay"))
            objCategory.AbsentDayType = LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("AbsentDayType")
        End If
        objCategory.PCalculateHalfDay = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("PCalculateHalfDay"))
        objCategory.PCalculateAbsentDay = CBool(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("PCalculateAbsentDay"))
        ' Any failure here, such as DBNull, a missing column or unparsable text, sets the minutes
        ' to 0 instead of throwing.
        Try
            objCategory.PHalfDayMins = CInt(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("PHalfDayMins"))
        Catch ex As Exception
            objCategory.PHalfDayMins = 0
        End Try
        Try
            objCategory.PAbsentDayMins = CInt(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("PAbsentDayMins").ToString)
        Catch ex As Exception
            objCategory.PAbsentDayMins = 0
        End Try

        ' The fallback copies GraceTime, so this block must stay after GraceTime is assigned
        ' above. For example, GraceTime 10 with an unreadable early-going value gives
        ' EarlyGoingGraceTime 10.
        Try
            objCategory.EarlyGoingGraceTime = CInt(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("EarlyGoingGraceTime"))
        Catch ex As Exception
            objCategory.EarlyGoingGraceTime = objCategory.GraceTime
        End Try
        ' MaxOT falls back to 0 when the column is missing, null or unconvertible.
        Try
            objCategory.MaxOT = CInt(LocalDataset.Tables("Employee&CategoryDetails").Rows(0).Item("MaxOT"))
        Catch ex As Exception
            objCategory.MaxOT = 0
        End Try
    End Sub
    ''' <summary>
    ''' The filter is built by appending ShiftId to "shiftId = ", so ShiftId must be set before the
    ''' call. If no row matches, rowsShiftDetails(0) throws. The shift's begin and end strings must
    ''' be set before the break blocks, which compare against them.
    ''' </summary>
    Private Shared Sub GetShiftDetails(ByVal GlobalDataset As DataSet, ByVal objAttendanceLog As AttendenceLogs, ByRef objShift As Shift)
        Dim rowsShiftDetails As DataView = New DataView(GlobalDataset.Tables("ShiftDetails"), "shiftId = " & objShift.ShiftId, "", DataViewRowState.CurrentRows)
        ' Times are kept as zero-padded 24-hour strings so that plain string comparisons below
        ' order them the same way as clock times, e.g. "08:30" < "17:00".
        objShift.ShiftBeginTime = CDate(rowsShiftDetails(0).Item("BeginTime")).ToString("HH:mm")
        objShift.ShiftEndTime = CDate(rowsShiftDetails(0).Item("EndTime")).ToString("HH:mm")
        objShift.Break1 = CBool(rowsShiftDetails(0).Item("Break1"))
        objShift.Break2 = CBool(rowsShiftDetails(0).Item("Break2"))
        objShift.punchEndDuration = CInt(rowsShiftDetails(0).Item("punchEndDuration"))
        objShift.PunchBeginDuration = CInt(rowsShiftDetails(0).Item("PunchBeginDuration"))
        ' The date-time is built by joining the date and time as text and parsing with CDate, so
        ' it follows the current culture's date format.
        objShift.ShiftBeginDateTime = CDate(objAttendanceLog.AttendanceDate & " " & objShift.ShiftBeginTime)
        objShift.IsGraceTimeApplicable = CBool(rowsShiftDetails(0).Item("IsGraceTimeApplicable"))
        If objShift.IsGraceTimeApplicable Then
            ' GraceTime and the partial-day fields are assigned only when their flag is set;
            ' otherwise the Shift keeps its previous values.
            objShift.GraceTime = CInt(rowsShiftDetails(0).Item("GraceTime"))
        End If
        objShift.IsPartialDayApplicable = CBool(rowsShiftDetails(0).Item("IsPartialDayApplicable"))
        If objShift.IsPartialDayApplicable Then
            objShift.PartialDay = CInt(rowsShiftDetails(0).Item("PartialDay"))
            objShift.PartialDayBeginTime = rowsShiftDetails(0).Item("PartialDayBeginTime")
            objShift.PartialDayEndTime = rowsShiftDetails(0).Item("PartialDayEndTime")
        End If

        ' A begin later than the end means the shift crosses midnight. For example, begin "22:00"
        ' and end "06:00" give an end of 06:00 on the next day. Equal begin and end stay on the
        ' same date.
        If (objShift.ShiftBeginTime > objShift.ShiftEndTime) Then
            objShift.ShiftEndDateTime = CDate(DateAdd(DateInterval.Day, 1, objAttendanceLog.AttendanceDate) & " " & objShift.ShiftEndTime)
        Else
            objShift.ShiftEndDateTime = CDate(objAttendanceLog.AttendanceDate & " " & objShift.ShiftEndTime)
        End If


        '=====================================================================================
        '            Break1EndTime  shiftstarttime  dayadd  put date
        '               13      <           9                 12/01/2010 08:30
        '               16      <           22                
        '               04      >            13       12/01/2010 08:30   12/01/2010 14:30
        '               14      >            13       
        'nightshift      20      >            02       12/01/2010 17:30   12/02/2010 02:00
        'break           03      >            02                          >  12/02/2010 04:00
        '                                                12/01/2010 11:00   12/01/2010 10:00
        '=====================================================================================
        If objShift.Break1 Then
            ' An unreadable break time becomes "00:00", and that value then goes through the same
            ' day placement as a real time.
            Try
                objShift.Break1BeginTime = CDate(rowsShiftDetails(0).Item("Break1BeginTime")).ToString("HH:mm")
            Catch ex As Exception
                objShift.Break1BeginTime = "00:00"
            End Try
            Try
                objShift.Break1EndTime = CDate(rowsShiftDetails(0).Item("Break1EndTime")).ToString("HH:mm")
            Catch ex As Exception
                objShift.Break1EndTime = "00:00"
            End Try
            ' A break that begins after the shift start sits on the attendance date, and its end
            ' moves to the next day when it is not later than the begin. For shift 22:00 with
            ' break 23:30–00:30, the begin stays on the date and the end "00:30" moves to the next
            ' day. A break beginning at or before the shift start is treated as after midnight.
            ' For shift 22:00 with break 02:00–02:30, both times go on the next day.
            If (objShift.Break1BeginTime > objShift.ShiftBeginTime) Then
                If (objShift.Break1BeginTime < objShift.Break1EndTime) Then
                    objShift.Break1BeginDateTime = CDate(objAttendanceLog.AttendanceDate & " " & objShift.Break1BeginTime)
                    objShift.Break1EndDateTime = CDate(objAttendanceLog.AttendanceDate & " " & objShift.Break1EndTime)
                Else
                    objShift.Break1BeginDateTime = CDate(objAttendanceLog.AttendanceDate & " " & objShift.Break1BeginTime)
                    objShift.Break1EndDateTime = CDate(DateAdd(DateInterval.Day, 1, objAttendanceLog.AttendanceDate) & " " & objShift.Break1EndTime)
                End If
            Else
                objShift.Break1BeginDateTime = CDate(DateAdd(DateInterval.Day, 1, objAttendanceLog.AttendanceDate) & " " & objShift.Break1BeginTime)
                objShift.Break1EndDateTime = CDate(DateAdd(DateInterval.Day, 1, objAttendanceLog.AttendanceDate) & " " & objShift.Break1EndTime)
            End If
        End If
        ' Break 2 uses the same defaults and day placement as break 1, judged against the shift
        ' begin time, not against break 1.
        If objShift.Break2 Then
            Try
                objShift.Break2BeginTime = CDate(rowsShiftDetails(0).Item("Break2BeginTime")).ToString("HH:mm")
            Catch ex As Exception
                objShift.Break2BeginTime = "00:00"
            End Try
            Try
                objShift.Break2EndTime = CDate(rowsShiftDetails(0).Item("Break2EndTime")).ToString("HH:mm")
            Catch ex As Exception
                objShift.Break2EndTime = "00:00"
            End Try
            ' For shift 09:00 with break 2 from 15:00 to 15:15, "15:00" > "09:00" and "15:00" <
            ' "15:15", so both times fall on the attendance date.
            If (objShift.Break2BeginTime > objShift.ShiftBeginTime) Then
                If (objShift.Break2BeginTime < objShift.Break2EndTime) Then
                    objShift.Break2BeginDateTime = CDate(objAttendanceLog.AttendanceDate & " " & objShift.Break2BeginTime)
                    objShift.Break2EndDateTime = CDate(objAttendanceLog.AttendanceDate & " " & objShift.Break2EndTime)
                Else
                    objShift.Break2BeginDateTime = CDate(objAttendanceLog.AttendanceDate & " " & objShift.Break2BeginTime)
                    objShift.Break2EndDateTime = CDate(DateAdd(DateInterval.Day, 1, objAttendanceLog.AttendanceDate) & " " & objShift.Break2EndTime)
                End If
            Else
                objShift.Break2BeginDateTime = CDate(DateAdd(DateInterval.Day, 1, objAttendanceLog.AttendanceDate) & " " & objShift.Break2BeginTime)
                objShift.Break2EndDateTime = CDate(DateAdd(DateInterval.Day, 1, objAttendanceLog.AttendanceDate) & " " & objShift.Break2EndTime)
            End If
        End If
    End Sub

End Class
