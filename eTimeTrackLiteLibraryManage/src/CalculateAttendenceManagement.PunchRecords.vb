' Turns the raw device punches inside one time window into an ordered in/out list and a worked
' duration, storing everything on the AttendenceLogs object passed in. The routine reads the
' dataset's LogRecords table and drops punches that come too soon after the last kept one. It
' fills in blank directions by alternation, then settles a trailing "in" punch using the
' category's missed-punch and first/last-punch settings. Duration is added to the value already on
' the log, not replaced. The table must have Logdate, DeviceId, Direction and DeviceSName columns.
Imports eTimeTrackLiteLibrary.Data.Master

Partial Public Class CalculateAttendenceManagement
    Inherits DatabaseConnection

#Region "Methods related to Detect Punch Records and Missing Punches"

    ''' <summary>
    ''' Fills LogRecords with the kept punches only, while CurrentLogRecords keeps every punch in
    ''' the window so PunchRecords can show all of them with the directions that were worked out.
    ''' </summary>
    Private Shared Sub GetPunchRecords(ByRef LocalDataset As System.Data.DataSet, ByRef objAttendanceLog As AttendenceLogs, ByVal begintime As Date, ByVal Endtime As Date, ByVal MinDiffBetweenTwoPunch As Integer, ByVal objCategory As Category, ByVal objShift As Shift)
        Dim nDirection As String
        Dim dtLastRecTime As Date
        Dim nDup_window As Integer
        Dim nCount As Integer, nLogCount As Integer
        Dim sPunchRecords As String = ""
        objAttendanceLog.LogRecords = New ArrayList()
        nDirection = "out"
        nCount = 0
        ' Window in minutes; it is compared in seconds below, so 5 means a punch must be more than
        ' 300 seconds after the last kept punch.
        nDup_window = MinDiffBetweenTwoPunch
        ' Sentinel far in the past, so the first candidate punch always passes the
        ' duplicate-window test.
        dtLastRecTime = "1900-01-01"
        Dim l_dv As DataView

        Dim CheckLastDirection As Boolean
        Dim IsMissPunchAllowed As Boolean
        Dim nLastDirection As String = "out"
        Dim CurrentLogRecords As New ArrayList()
        ' Both ends of the window are inclusive, and the time is formatted only to the minute.
        ' Ascending order is needed because the direction inference and the pairing further down
        ' rely on the sequence.
        l_dv = New DataView(LocalDataset.Tables("LogRecords"), " logDate >=#" & begintime.ToString("yyyy-MM-dd HH:mm") & "# and logDate <= #" & Endtime.ToString("yyyy-MM-dd HH:mm") & "#", "Logdate asc", DataViewRowState.CurrentRows)
        nCount = 0
        While nCount < l_dv.Count
            ' Writes the blank back into the underlying row, so the later string comparisons never
            ' meet DBNull.
            If IsDBNull(l_dv(nCount)("Direction")) Then
                l_dv(nCount).Row("Direction") = ""
            End If
            Dim aLog As New logs()

            aLog.LogDate = l_dv(nCount)("Logdate")
            aLog.DeviceId = l_dv(nCount)("DeviceId")
            aLog.Direction = l_dv(nCount)("Direction")
            aLog.DeviceSName = l_dv(nCount)("DeviceSName")
            ' Only the first 251 punches go into the string. It is rebuilt from scratch after the
            ' directions are known.
            If nCount <= 250 Then
                objAttendanceLog.PunchRecords = objAttendanceLog.PunchRecords & aLog.LogDate.ToString("HH:mm") & ":" & aLog.Direction & "(" & aLog.DeviceSName & "),"
            End If
            CurrentLogRecords.Add(aLog)
            ' Overwritten on each row, so it ends up holding the last punch in the window.
            objAttendanceLog.LastLogRecord = l_dv(nCount)("Logdate")
            objAttendanceLog.LastLogRecordDevice = l_dv(nCount)("DeviceSName")
            nCount += 1
        End While

        'Clean-up duplicate time punchr
        nCount = 0
        dtLastRecTime = "1900-01-01"
        While nCount < l_dv.Count
            ' A window that starts with an "out" punch skips that first punch, so the day cannot
            ' open on an out.
            If (Not (nCount = 0 And l_dv(nCount)("Direction") = "out")) Then
                ' Measured from the last kept punch, not the last seen one. With a 5-minute
                ' window, 09:00, 09:03 and 09:10 keep 09:00 and 09:10, because 09:10 is 600
                ' seconds after 09:00.
                If Math.Abs(DateDiff(DateInterval.Second, dtLastRecTime, l_dv(nCount)("Logdate"))) > (nDup_window * 60) Then
                    Dim objLog As New logs()
                    objLog.LogDate = l_dv(nCount)("Logdate")
                    objLog.DeviceId = l_dv(nCount)("DeviceId")
                    objLog.Direction = l_dv(nCount)("Direction")
                    objLog.DeviceSName = l_dv(nCount)("DeviceSName")
                    dtLastRecTime = l_dv(nCount)("Logdate")

                    ' A blank direction takes the opposite of the previous kept punch. Since
                    ' nDirection starts as "out", a blank first punch becomes "in".
                    If Trim(objLog.Direction) = "" Then
                        If nDirection = "in" Then
                            objLog.Direction = "out"
                        Else
                            objLog.Direction = "in"
                        End If
                    End If
                    nDirection = objLog.Direction

                    objAttendanceLog.LogRecords.Add(objLog)
                    Dim iCount As Integer = 0
                    While iCount < CurrentLogRecords.Count
                        ' Copies the worked-out direction back into the display list. A match
                        ' needs both the same device and the same timestamp.
                        If CurrentLogRecords.Item(iCount).DeviceId = objLog.DeviceId And CDate(CurrentLogRecords.Item(iCount).LogDate) = objLog.LogDate Then
                            CurrentLogRecords.Item(iCount).Direction = objLog.Direction
                        End If
                        iCount += 1
                    End While
                End If
            End If
            nCount += 1
        End While
        nCount = 0
        ' Cleared because the first loop appended to whatever text was already on the log.
        objAttendanceLog.PunchRecords = ""
        While nCount < CurrentLogRecords.Count
            If nCount <= 250 Then
                objAttendanceLog.PunchRecords = objAttendanceLog.PunchRecords & CDate(CurrentLogRecords.Item(nCount).LogDate).ToString("HH:mm") & ":" & CurrentLogRecords.Item(nCount).Direction & "(" & CurrentLogRecords.Item(nCount).DeviceSName & "),"
            Else
                Exit While
            End If
            nCount += 1
        End While
        'remove trailing in and outs and set AMissedOutPunch to true
        CheckLastDirection = True
        IsMissPunchAllowed = objCategory.ForMissedPunch
        If objAttendanceLog.LogRecords.Count > 0 Then
            objAttendanceLog.InTime = objAttendanceLog.LogRecords(0).LogDate
            objAttendanceLog.InDeviceId = objAttendanceLog.LogRecords(0).DeviceSName
        End If
        objAttendanceLog.IsMissedOutPunch = False
        While CheckLastDirection And objAttendanceLog.LogRecords.Count > 0
            ' Repeats while the last kept punch is "in". Each branch either changes that last
            ' punch or stops the loop.
            If DirectCast(objAttendanceLog.LogRecords.Item(objAttendanceLog.LogRecords.Count - 1), logs).Direction = "in" Then
                objAttendanceLog.IsMissedOutPunch = True
                If IsMissPunchAllowed = False Then 'if missing punch automatically assign time for the current shift for the current device
                    Dim objOutPunch As New logs
                    ' The made-up out time is the shift end, unless the dangling in is at or after
                    ' the shift end; then the window end is used.
                    If DirectCast(objAttendanceLog.LogRecords.Item(objAttendanceLog.LogRecords.Count - 1), logs).LogDate >= objShift.ShiftEndDateTime Then
                        objOutPunch.LogDate = Endtime
                    Else
                        objOutPunch.LogDate = objShift.ShiftEndDateTime
                    End If

                    ' With first/last-punch mode and more than two records, the second-to-last
                    ' punch is dropped and the last one becomes the out. The missed-out flag is
                    ' then cleared and the loop ends on its next check.
                    If objCategory.ConsiderFirstLastPunch = True And objAttendanceLog.LogRecords.Count > 2 Then
                        objAttendanceLog.LogRecords.RemoveAt(objAttendanceLog.LogRecords.Count - 2)
                        DirectCast(objAttendanceLog.LogRecords.Item(objAttendanceLog.LogRecords.Count - 1), logs).Direction = "out"
                        objAttendanceLog.IsMissedOutPunch = False
                    Else
                        objOutPunch.Direction = "out"
                        ' Adds a made-up out punch tagged "SE", makes it the last record, and adds
                        ' it to the display string.
                        objOutPunch.DeviceSName = "SE"
                        objAttendanceLog.LastLogRecord = objOutPunch.LogDate
                        objAttendanceLog.LastLogRecordDevice = objOutPunch.DeviceSName
                        objAttendanceLog.LogRecords.Add(objOutPunch)
                        objAttendanceLog.PunchRecords = objAttendanceLog.PunchRecords & objOutPunch.LogDate.ToString("HH:mm") & ":" & objOutPunch.Direction & "(SE),"
                        CheckLastDirection = False
                    End If
                Else
                    If objCategory.ConsiderFirstLastPunch = True And objAttendanceLog.LogRecords.Count > 2 Then
                        objAttendanceLog.LogRecords.RemoveAt(objAttendanceLog.LogRecords.Count - 2)
                        DirectCast(objAttendanceLog.LogRecords.Item(objAttendanceLog.LogRecords.Count - 1), logs).Direction = "out"
                        objAttendanceLog.IsMissedOutPunch = False
                    Else
                        ' When missed punches are allowed, each trailing "in" is removed in turn.
                        ' IsMissedOutPunch stays True.
                        objAttendanceLog.LogRecords.RemoveAt(objAttendanceLog.LogRecords.Count - 1)
                    End If
                End If
            Else
                CheckLastDirection = False
            End If
        End While 'End of do

        'end remove trailing in and outs
        If objAttendanceLog.LogRecords.Count > 0 Then
            ' Taken after the trailing fix-up, so OutTime can be a made-up "SE" punch or can be
            ' missing when every record was removed.
            objAttendanceLog.OutTime = objAttendanceLog.LogRecords.Item(objAttendanceLog.LogRecords.Count - 1).LogDate
            objAttendanceLog.OutDeviceId = objAttendanceLog.LogRecords.Item(objAttendanceLog.LogRecords.Count - 1).DeviceSName
            objAttendanceLog.lastPunch = objAttendanceLog.OutTime
        End If

        'calculation of duration
        Dim ndiff As Integer
        ' Starts from the existing Duration, so a second call on the same log adds to it.
        ndiff = objAttendanceLog.Duration
        If objAttendanceLog.LogRecords.Count > 0 Then
            If objCategory.ConsiderFirstLastPunch = True Then
                ' Whole minutes from the first to the last kept punch. Seconds are dropped by the
                ' minute-level formatting.
                ndiff += Math.Abs(DateDiff("n", (DirectCast(objAttendanceLog.LogRecords.Item(0), logs).LogDate.ToString("yyyy-MM-dd HH:mm")), (DirectCast(objAttendanceLog.LogRecords.Item(objAttendanceLog.LogRecords.Count - 1), logs).LogDate.ToString("yyyy-MM-dd HH:mm"))))
            Else
                nCount = 0
                While nCount < objAttendanceLog.LogRecords.Count
                    ' Pairs a run of ins with the run of outs that follows. The first in of the
                    ' run is measured against the last out of that run.
                    If objAttendanceLog.LogRecords.Item(nCount).direction = "in" Then
                        nLogCount = nCount + 1
                        While nLogCount < objAttendanceLog.LogRecords.Count - 1 'added boundary check
                            If objAttendanceLog.LogRecords.Item(nLogCount).direction <> "in" Then
                                Exit While
                            End If
                            nLogCount += 1
                        End While 'end change to add boundary check
                        ' Steps back one place when a non-out record ends the run. For in 09:00,
                        ' in 09:10, out 13:00, out 13:05, in 14:00, out 18:00, this gives 245 plus
                        ' 240, so 485 minutes.
                        While nLogCount < objAttendanceLog.LogRecords.Count - 1 'added boundary check
                            If objAttendanceLog.LogRecords.Item(nLogCount).direction <> "out" Then
                                nLogCount -= 1
                                Exit While
                            End If
                            nLogCount += 1
                        End While 'end change to add boundary check
                        ' Covers an "in" that is the final record. Here nLogCount stays at Count,
                        ' is moved back onto the in itself, and adds zero minutes.
                        If nLogCount = objAttendanceLog.LogRecords.Count Then
                            nLogCount -= 1
                        End If
                        ndiff += Math.Abs(DateDiff("n", (DirectCast(objAttendanceLog.LogRecords.Item(nCount), logs).LogDate.ToString("yyyy-MM-dd HH:mm")), (DirectCast(objAttendanceLog.LogRecords.Item(nLogCount), logs).LogDate.ToString("yyyy-MM-dd HH:mm"))))
                        ' Carries on after the out that was consumed, so those outs are not
                        ' counted again.
                        nCount = nLogCount
                    End If
                    nCount += 1
                End While
            End If
        End If
        objAttendanceLog.Duration = ndiff
    End Sub

#End Region 'end of details related to Punch Records and Missing Punches
End Class
