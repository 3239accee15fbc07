' Saves one employee's computed attendance day and records its effect on neighbouring days. In
' random-check mode it only rewrites the direction of each raw punch, in DeviceLogs and in the
' matching monthly DeviceLogs table. Otherwise it applies the absence rules, then inserts, updates
' or deletes the AttendanceLogs row. After either branch it may turn earlier weekly-off and
' holiday rows into absences. KeepAttendanceLog then mirrors the day into the in-memory DataSet.
' The class-level ContinousLateCount carries state from one call to the next, so days must be
' saved in date order.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports eTimeTrackLiteLibrary.DatabaseConnection
Imports eTimeTrackLiteLibrary.DataManager


Partial Public Class CalculateAttendenceManagement

    Inherits DatabaseConnection
#Region "Attendance Log Saved in Device Logs"

    Private Shared Sub SaveAttendanceLog(ByVal objAttendenceLogs As Data.Master.AttendenceLogs, ByRef EmployeeDataSet As DataSet, ByVal RandomCheckPurpose As Boolean)

        setupDB()
        ' One command object is reused for every statement below. Its parameter list must be
        ' emptied before each concatenated statement, or a stale "?" value would remain attached.
        Dim cmd As New OleDbCommand

        ' Negative durations are clamped to 0 before they reach the insert, the update or the
        ' in-memory row.
        If objAttendenceLogs.Duration < 0 Then
            objAttendenceLogs.Duration = 0


        End If

        ' A value of -1 in OverTimeE leaves the computed OverTime alone. Any other value replaces
        ' it, and that replacement is what gets stored in OverTime.
        If objAttendenceLogs.OverTimeE <> -1 Then
            objAttendenceLogs.OverTime = objAttendenceLogs.OverTimeE
        End If

        ' This branch changes only punch directions, never AttendanceLogs. The previous-day rules
        ' and KeepAttendanceLog below still run afterwards.
        If RandomCheckPurpose = True Then

            Dim i As Integer = 0
            If objAttendenceLogs.LogRecords IsNot Nothing AndAlso objAttendenceLogs.LogRecords.Count > 0 Then
                Dim EmpCode = objAttendenceLogs.EmployeeCode
                Do While objAttendenceLogs.LogRecords.Count > i
                    Dim AttDirection As String = Convert.ToString(objAttendenceLogs.LogRecords(i).direction)
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("?", AttDirection)
                    ' The punch is matched by employee code and by its exact timestamp to the
                    ' second, written as a #-delimited date literal. Single quotes in the code are
                    ' doubled so they do not end the string literal.
                    cmd.CommandText = "update DeviceLogs set AttDirection = ? where UserId= '" & Replace(EmpCode, "'", "''") & "' and LogDate= #" & CDate(objAttendenceLogs.LogRecords(i).LogDate).ToString("yyyy-MM-dd HH:mm:ss") & "#"
                    MyExecuteNonQuery(cmd)
                    Dim LogMonth, LogYear As Integer
                    LogMonth = Convert.ToDateTime(objAttendenceLogs.LogRecords(i).LogDate).Month
                    LogYear = Convert.ToDateTime(objAttendenceLogs.LogRecords(i).LogDate).Year
                    ' The monthly table name uses the month without zero padding. A log in month 3
                    ' therefore targets DeviceLogs_3_ followed by the four-digit year.
                    Dim LogTableName As String = LogMonth & "_" & LogYear
                    LogTableName = "DeviceLogs_" & LogTableName
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("?", AttDirection)
                    cmd.CommandText = "update " & LogTableName & " set AttDirection = ? where UserId= '" & Replace(EmpCode, "'", "''") & "' and LogDate= #" & CDate(objAttendenceLogs.LogRecords(i).LogDate).ToString("yyyy-MM-dd HH:mm:ss") & "#"
                    MyExecuteNonQuery(cmd)
                    i = i + 1
                Loop
                ' The parameter is cleared so no direction value is left on the shared command.
                cmd.Parameters.Clear()
            End If
        Else

            If objAttendenceLogs.MarkWOandHAsAbsent Then
                ' A holiday or weekly off with nothing present becomes a full absence when the
                ' previous day was absent and no leave applies. The off-day flags are reset to 0
                ' so the day is not counted both as off and as absent.
                If objAttendenceLogs.PrevdayIsAbsent And (objAttendenceLogs.Holiday Or objAttendenceLogs.WeeklyOff) And objAttendenceLogs.Present = 0 And Not objAttendenceLogs.IsOnLeave Then
                    objAttendenceLogs.Absent = 1
                    objAttendenceLogs.Status = "Absent"
                    objAttendenceLogs.StatusCode = "A"
                    objAttendenceLogs.Holiday = 0
                    objAttendenceLogs.WeeklyOff = 0
                End If
            End If

            ' This fires only on a fully present working day (Present exactly 1) once the late
            ' streak reaches the threshold. Example: with ContiousLateDays 3 and a count of 4, a
            ' "Full Day" type gives Absent 1 and Present 0, and the count drops to 1. With "Half
            ' Day", Present 1 becomes 0.5 and Absent rises by 0.5.
            If objAttendenceLogs.MarkAsAbsentForContiousdays And objAttendenceLogs.Holiday = 0 And objAttendenceLogs.WeeklyOff = 0 And Not objAttendenceLogs.IsOnLeave And ContinousLateCount >= objAttendenceLogs.ContiousLateDays And objAttendenceLogs.Present = 1 Then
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
                ' An OD suffix is appended to both Status and StatusCode. The late reason on the
                ' next line goes only into Status.
                If objAttendenceLogs.IsonSpecialOff Then
                    objAttendenceLogs.Status = objAttendenceLogs.Status & "(On OD)"
                    objAttendenceLogs.StatusCode = objAttendenceLogs.StatusCode & "(OD)"

                End If
                objAttendenceLogs.Status = objAttendenceLogs.Status & "(Due to Continous Late)"
                ' Only the threshold is subtracted, not the whole count, so any surplus lates
                ' carry into the next penalty.
                ContinousLateCount -= objAttendenceLogs.ContiousLateDays
            End If

            ' A leave day keeps no late or early minutes.
            If objAttendenceLogs.IsOnLeave Then
                objAttendenceLogs.EarlyBy = 0
                objAttendenceLogs.LateBy = 0
            End If

            If objAttendenceLogs.AttendanceLogId = 0 Then
                Dim objErr As New Data.Common.ErrorObj
                ' When the caller has no id, the existing row for this employee and date is looked
                ' up. A rerun then updates that row instead of inserting a second one.
                objAttendenceLogs.AttendanceLogId = AttendenceManagement.GetAttLogIdByEmployeeIdAndAttDate(objAttendenceLogs.EmployeeId, objAttendenceLogs.AttendanceDate, objErr)
            End If

            If objAttendenceLogs.AttendanceLogId = 0 Then 'New record-> Insert Record in AttendanceLogs

                ' Rows are written only for dates between joining and leaving inclusive. A new day
                ' outside that range is silently not stored.
                If objAttendenceLogs.AttendanceDate >= objAttendenceLogs.DOJ And objAttendenceLogs.AttendanceDate <= objAttendenceLogs.DOR Then
                    ' Booleans go through CInt, so a true flag is stored as -1 and a false one as
                    ' 0. Text fields have their quotes doubled to keep each literal intact.
                    cmd.CommandText = "Insert into AttendanceLogs(AttendanceDate,EmployeeId,InTime,InDeviceId,OutTime,OutDeviceId,Duration,LateBy,EarlyBy,IsOnLeave,LeaveTypeId, LeaveType,LeaveDuration,LeaveRemarks,PunchRecords,ShiftId,Status,StatusCode,P1Status,P2Status,P3Status,IsonSpecialOff,SpecialOffType,SpecialOffRemark,SpecialOffDuration,OverTime,OverTimeE,Holiday,WeeklyOff,Absent,Present,MissedOutPunch) values( '" & objAttendenceLogs.AttendanceDate.ToString("yyyy-MM-dd") & "'," & _
                objAttendenceLogs.EmployeeId & ",'" & objAttendenceLogs.InTime.ToString("yyyy-MM-dd HH:mm:ss") & "','" & Replace(objAttendenceLogs.InDeviceId, "'", "''") & "','" & objAttendenceLogs.OutTime.ToString("yyyy-MM-dd HH:mm:ss") & "','" & Replace(objAttendenceLogs.OutDeviceId, "'", "''") & "'," & objAttendenceLogs.Duration & "," & objAttendenceLogs.LateBy & "," & _
                objAttendenceLogs.EarlyBy & "," & CInt(objAttendenceLogs.IsOnLeave) & "," & objAttendenceLogs.LeaveTypeId & ",'" & Replace(objAttendenceLogs.LeaveType, "'", "''") & "'," & objAttendenceLogs.LeaveDuration & ",'" & Replace(objAttendenceLogs.LeaveRemarks, "'", "''") & "','" & Replace(objAttendenceLogs.PunchRecords, "'", "''") & "'," & objAttendenceLogs.ShiftId _
                   & ",'" & Replace(objAttendenceLogs.Status, "'", "''") & "','" & Replace(objAttendenceLogs.StatusCode, "'", "''") & "','" & Replace(objAttendenceLogs.P1Status, "'", "''") & "','" & Replace(objAttendenceLogs.P2Status, "'", "''") & "','" & Replace(objAttendenceLogs.P3Status, "'", "''") & "'," & CInt(objAttendenceLogs.IsonSpecialOff) & ",'" & Replace(objAttendenceLogs.SpecialOffType, "'", "''") & "','" & Replace(objAttendenceLogs.SpecialOffRemark, "'", "''") & "'," & objAttendenceLogs.SpecialOffDuration & "," & objAttendenceLogs.OverTime & "," & objAttendenceLogs.OverTimeE & "," & objAttendenceLogs.Holiday & "," & objAttendenceLogs.WeeklyOff & "," & objAttendenceLogs.Absent & "," & objAttendenceLogs.Present & "," & CInt(objAttendenceLogs.IsMissedOutPunch) & ")"

                    MyExecuteNonQuery(cmd)
                End If

            Else
                'Record Exists ->Update Record In AttendanceLogs
                If objAttendenceLogs.AttendanceDate >= objAttendenceLogs.DOJ And objAttendenceLogs.AttendanceDate <= objAttendenceLogs.DOR Then
                    ' Every column is rewritten from the object, keyed by AttendanceLogId.
                    cmd.CommandText = "Update AttendanceLogs set AttendanceDate='" & objAttendenceLogs.AttendanceDate.ToString("yyyy-MM-dd") & "',EmployeeId=" & objAttendenceLogs.EmployeeId & ",InTime='" & objAttendenceLogs.InTime.ToString("yyyy-MM-dd HH:mm:ss") & "',InDeviceId= '" & Replace(objAttendenceLogs.InDeviceId, "'", "''") & "',OutTime='" & objAttendenceLogs.OutTime.ToString("yyyy-MM-dd HH:mm:ss") & "',OutDeviceId='" & Replace(objAttendenceLogs.OutDeviceId, "'", "''") & "',Duration= " & objAttendenceLogs.Duration & ",LateBy=" & objAttendenceLogs.LateBy & ",EarlyBy=" & objAttendenceLogs.EarlyBy & ",IsOnLeave=" & CInt(objAttendenceLogs.IsOnLeave) & _
                ", LeaveTypeId=" & objAttendenceLogs.LeaveTypeId & ",LeaveType='" & Replace(objAttendenceLogs.LeaveType, "'", "''") & "',LeaveDuration=" & objAttendenceLogs.LeaveDuration & ",LeaveRemarks='" & Replace(objAttendenceLogs.LeaveRemarks, "'", "''") & "',PunchRecords='" & Replace(objAttendenceLogs.PunchRecords, "'", "''") & "',ShiftId=" & objAttendenceLogs.ShiftId & _
                   ",Status='" & Replace(objAttendenceLogs.Status, "'", "''") & "',StatusCode='" & Replace(objAttendenceLogs.StatusCode, "'", "''") & "',P1Status='" & Replace(objAttendenceLogs.P1Status, "'", "''") & "',P2Status='" & Replace(objAttendenceLogs.P2Status, "'", "''") & "',P3Status='" & Replace(objAttendenceLogs.P3Status, "'", "''") & "',IsonSpecialOff=" & CInt(objAttendenceLogs.IsonSpecialOff) & ",SpecialOffType='" & Replace(objAttendenceLogs.SpecialOffType, "'", "''") & "',SpecialOffRemark='" & Replace(objAttendenceLogs.SpecialOffRemark, "'", "''") & "',SpecialOffDuration=" & objAttendenceLogs.SpecialOffDuration & ",OverTime=" & objAttendenceLogs.OverTime & ",OverTimeE= " & objAttendenceLogs.OverTimeE & ",Holiday=" & objAttendenceLogs.Holiday & ",WeeklyOff=" & objAttendenceLogs.WeeklyOff & ",Absent=" & objAttendenceLogs.Absent & ",Present=" & objAttendenceLogs.Present & ",MissedOutPunch=" & CInt(objAttendenceLogs.IsMissedOutPunch) & "  where AttendanceLogId=" & objAttendenceLogs.AttendanceLogId
                    MyExecuteNonQuery(cmd)
                Else
                    ' An existing row whose date falls outside the joining-to-leaving range is
                    ' removed.
                    cmd.CommandText = "Delete From AttendanceLogs  where AttendanceLogId=" & objAttendenceLogs.AttendanceLogId
                    MyExecuteNonQuery(cmd)
                End If

            End If
        End If

        'Updating Absent for PreDay 
        If objAttendenceLogs.IsPreDayMarkAsAbsent And objAttendenceLogs.Absent > 0 And Not objAttendenceLogs.IsOnLeave And objAttendenceLogs.WeeklyOff = 0 And objAttendenceLogs.Holiday = 0 And objAttendenceLogs.AttendanceDate >= objAttendenceLogs.DOJ And objAttendenceLogs.AttendanceDate <= objAttendenceLogs.DOR Then
            ' This walks backward from the day before one day at a time. Each consecutive weekly
            ' off or holiday with Present 0 is rewritten as Absent. The walk stops at the first
            ' day that is not such an off day, or that has no row.
            Dim FindPrevday As Boolean = True
            Dim preDate As Date = DateAdd(DateInterval.Day, -1, objAttendenceLogs.AttendanceDate)
            Do While FindPrevday
                cmd.CommandText = "select AttendanceLogId,Weeklyoff,Present,Holiday From AttendanceLogs where AttendanceDate=#" & preDate.ToString("yyyy-MM-dd") & "# and EmployeeId=" & objAttendenceLogs.EmployeeId
                Dim dr = MyExecuteReader(cmd)
                If dr.Read Then
                    If (CInt(dr("Weeklyoff")) = 1 Or CInt(dr("Holiday")) = 1) And CDbl(dr("Present")) = 0 Then
                        cmd.CommandText = "Update AttendanceLogs set  Status='Absent' , StatusCode='A' , Absent=1 , Weeklyoff=0, Holiday=0 where AttendanceLogId=" & CInt(dr("AttendanceLogId"))
                        ' The reader is closed before the same command object runs the update.
                        dr.Close()
                        MyExecuteNonQuery(cmd)
                        preDate = DateAdd(DateInterval.Day, -1, preDate)
                        'Update Status of weeklyOff to absent
                    Else
                        FindPrevday = False
                    End If
                Else
                    FindPrevday = False
                End If
                dr.Close()
            Loop
        End If
        ' This is the sandwich rule. It runs only when neither the previous-day rule nor the
        ' off-day-as-absent rule is enabled, and only when today is a full absence on a working
        ' day.
        If objAttendenceLogs.IsMarkAsAbsentIfBothPreAndSuffixDayAbsent And Not objAttendenceLogs.IsPreDayMarkAsAbsent And Not objAttendenceLogs.MarkWOandHAsAbsent And objAttendenceLogs.AttendanceDate >= objAttendenceLogs.DOJ And objAttendenceLogs.AttendanceDate <= objAttendenceLogs.DOR Then
            If objAttendenceLogs.Absent = 1 And Not objAttendenceLogs.IsOnLeave And objAttendenceLogs.WeeklyOff = 0 And objAttendenceLogs.Holiday = 0 Then
                Dim FindPrevday As Boolean = True
                Dim preDate As Date = DateAdd(DateInterval.Day, -1, objAttendenceLogs.AttendanceDate)
                Dim SuffixMarktoAbsent As Boolean = False
                Dim OffDayLogIds As String = ""
                Do While FindPrevday
                    cmd.CommandText = "select AttendanceLogId,Weeklyoff,Present,Holiday,IsOnLeave From AttendanceLogs where AttendanceDate=#" & preDate.ToString("yyyy-MM-dd") & "# and EmployeeId=" & objAttendenceLogs.EmployeeId
                    Dim dr = MyExecuteReader(cmd)
                    If dr.Read Then
                        ' Unpresent off days are collected while walking backward. An off day that
                        ' has any presence ends the walk without marking anything.
                        If CInt(dr("Weeklyoff")) = 1 Or CInt(dr("Holiday")) = 1 Then
                            If CDbl(dr("Present")) = 0 Then
                                OffDayLogIds &= CInt(dr("AttendanceLogId")) & ","
                                preDate = DateAdd(DateInterval.Day, -1, preDate)

                            Else
                                FindPrevday = False
                            End If

                        Else
                            FindPrevday = False

                            ' The first working day reached decides the outcome. The collected off
                            ' days become absences only if that day was also absent and not on
                            ' leave.
                            If CDbl(dr("Present")) = 0 And Not CBool(dr("IsOnLeave")) Then
                                SuffixMarktoAbsent = True
                            End If
                        End If

                    Else
                        FindPrevday = False
                    End If
                    dr.Close()
                Loop
                ' Example: today is absent and the two previous days are weekly offs with Present
                ' 0, with ids 12 and 11. The day before those is absent with no leave. The list
                ' "12,11," is trimmed to "12,11", and both rows become Absent.
                If OffDayLogIds <> "" And SuffixMarktoAbsent Then
                    OffDayLogIds = OffDayLogIds.Substring(0, OffDayLogIds.Length - 1)
                    cmd.CommandText = "Update AttendanceLogs set  Status='Absent' , StatusCode='A' , Absent=1 , Weeklyoff=0, Holiday=0 where AttendanceLogId in ( " & OffDayLogIds & " )"
                    MyExecuteNonQuery(cmd)
                End If
            End If
        End If
        ' This runs on every path, including random-check mode and dates outside the employment
        ' range.
        KeepAttendanceLog(objAttendenceLogs, EmployeeDataSet)
    End Sub

    ''' <summary>
    ''' Keeps the day in the employee's in-memory AttendanceLogs table, where the next day reads
    ''' its previous day.
    ''' </summary>
    Private Shared Sub KeepAttendanceLog(ByVal objAttendenceLogs As Data.Master.AttendenceLogs, ByVal EmployeeDataSet As DataSet)
        Dim drw As DataRowView
        Dim dv As DataView
        ' The view selects the row with this attendance date. When none exists, AddNew creates
        ' one, and EndEdit commits it to the table.
        dv = New DataView(EmployeeDataSet.Tables("AttendanceLogs"), " AttendanceDate =#" & objAttendenceLogs.AttendanceDate.ToString("yyyy-MM-dd") & "#", "", DataViewRowState.CurrentRows)
        If dv.Count = 0 Then
            drw = dv.AddNew
        Else
            drw = dv(0)
        End If
        ' Only the listed columns are written. Other columns keep their previous values, or their
        ' defaults on a new row.
        drw.BeginEdit()
        drw("OutTime") = objAttendenceLogs.OutTime
        drw("ShiftId") = objAttendenceLogs.ShiftId
        drw("AttendanceDate") = objAttendenceLogs.AttendanceDate
        drw("EmployeeId") = objAttendenceLogs.EmployeeId
        drw("Absent") = objAttendenceLogs.Absent
        drw("LateBy") = objAttendenceLogs.LateBy
        drw("Holiday") = objAttendenceLogs.Holiday
        drw("WeeklyOff") = objAttendenceLogs.WeeklyOff
        drw("Present") = objAttendenceLogs.Present
        ' The leave flag is stored as an integer, so true becomes -1, matching the database row.
        drw("IsOnLeave") = CInt(objAttendenceLogs.IsOnLeave)
        drw.EndEdit()

    End Sub
#End Region


End Class
