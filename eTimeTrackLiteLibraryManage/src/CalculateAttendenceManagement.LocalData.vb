' Builds a one-day working DataSet for one employee, and checks whether an attendance log exists
' for a date. LoadLocalDataSet copies date-filtered snapshots of tables from the employee DataSet
' into LocalDataset. If the day has an approved special entry, it adds its begin and end times to
' the local LogRecords copy as in and out punches, so later steps read them like real punches.
' Shift tables are copied only when the MasterSettings IsFixedShift flag is false. The two check
' functions look for an exact-date match in AttendanceLogs.
Partial Public Class CalculateAttendenceManagement
    Inherits DatabaseConnection

    ''' <summary>
    ''' AttendanceDate is put inside # delimiters in DataView filters and is also parsed by CDate,
    ''' so it must be in a form both accept, such as yyyy-MM-dd. LocalDataset must not already hold
    ''' tables with these names, because Tables.Add rejects duplicate names.
    ''' </summary>
    Public Shared Sub LoadLocalDataSet(ByVal AttendanceDate As String, ByVal GlobalDataset As DataSet, ByVal EmployeeDataSet As DataSet, ByRef LocalDataset As DataSet, ByVal EmployeeDeviceCode As String)

        Dim dv As New DataView
        Dim dt As New DataTable

        'employee and category tables from empdataset
        dt = New DataTable
        ' An empty filter and sort keep every current row. ToTable builds a new detached table,
        ' which matters because a DataTable that still belongs to EmployeeDataSet cannot be added
        ' to LocalDataset.
        dv = New DataView(EmployeeDataSet.Tables("Employee&CategoryDetails"), "", "", DataViewRowState.CurrentRows)
        dt = dv.ToTable()
        dt.TableName = "Employee&CategoryDetails"
        LocalDataset.Tables.Add(dt)

        'holiday'tables from empdataset
        dv = New DataView(EmployeeDataSet.Tables("HolidayDetails"), " HolidayDate=#" & AttendanceDate & "#", "", DataViewRowState.CurrentRows)
        dt = dv.ToTable()
        dt.TableName = "HolidayDetails"
        LocalDataset.Tables.Add(dt)

        'logs tables from empdataset
        dt = New DataTable
        dt = EmployeeDataSet.Tables("LogRecords")
        ' For day D, the window runs from D 00:00 to D+1 23:59:59, so punches from a shift that
        ' crosses midnight stay with day D.
        dv = New DataView(dt, "  LogDate >= #" & AttendanceDate & " 00:00# and LogDate <= #" & DateAdd(DateInterval.Day, 1, CDate(AttendanceDate)).ToString("yyyy-MM-dd") & " 23:59:59#", "", DataViewRowState.CurrentRows)
        dt = dv.ToTable()
        dt.TableName = "LogRecords"
        LocalDataset.Tables.Add(dt)

        'leave
        dt = New DataTable
        dt = EmployeeDataSet.Tables("LeaveEntriesDetails")
        ' Keeps leave rows whose range covers the date, with both ends inclusive.
        dv = New DataView(dt, " FromDate <= #" & AttendanceDate & "# and ToDate >= #" & AttendanceDate & " #", "", DataViewRowState.CurrentRows)
        dt = dv.ToTable()
        dt.TableName = "LeaveEntriesDetails"
        LocalDataset.Tables.Add(dt)

        'special
        dt = New DataTable
        dt = EmployeeDataSet.Tables("SpecialEntriesDetails")
        dv = New DataView(dt, " FromDate <= #" & AttendanceDate & " # and ToDate >= #" & AttendanceDate & "#", "", DataViewRowState.CurrentRows)
        dt = dv.ToTable()
        dt.TableName = "SpecialEntriesDetails"
        LocalDataset.Tables.Add(dt)

        'insert special time to logrecords
        If LocalDataset.Tables("SpecialEntriesDetails").Rows.Count > 0 Then
            ' Only the first special-entry row is read; any other rows that cover the same date
            ' are not looked at.
            Dim IsApprovespecial As Boolean = LocalDataset.Tables("SpecialEntriesDetails").Rows(0)("IsApproved")

            If IsApprovespecial = True Then

                Dim startDateSplecialTime As String = CDate(AttendanceDate + " " & LocalDataset.Tables("SpecialEntriesDetails").Rows(0)("BeginTime")).ToString("yyyy-MM-dd HH:mm:ss")
                Dim endDateSplecialTime As String = CDate(AttendanceDate + " " & LocalDataset.Tables("SpecialEntriesDetails").Rows(0)("EndTime")).ToString("yyyy-MM-dd HH:mm:ss")
                ' An end time earlier than the begin time means the span crosses midnight. For
                ' example, begin 22:00 and end 06:00 becomes D 22:00 to D+1 06:00.
                If CDate(startDateSplecialTime) > CDate(endDateSplecialTime) Then

                    endDateSplecialTime = DateAdd(DateInterval.Day, 1, CDate(endDateSplecialTime)).ToString("yyyy-MM-dd HH:mm:ss")

                End If

                ' A punch is added only when no log has exactly this timestamp, so a real punch at
                ' the same moment is not doubled. The rows go only into the local copy, because
                ' LogRecords here came from ToTable, so EmployeeDataSet is not changed.
                Dim SplecialTimeStartDV As New DataView(LocalDataset.Tables("LogRecords"), "logDate =#" & startDateSplecialTime & "# ", "", DataViewRowState.CurrentRows)
                If SplecialTimeStartDV.Count = 0 Then
                    Dim dr As DataRow
                    dr = LocalDataset.Tables("LogRecords").NewRow()
                    dr.BeginEdit()
                    dr("LogDate") = startDateSplecialTime
                    dr("Direction") = "in"
                    dr("DeviceSName") = "OD"
                    dr("UserId") = EmployeeDeviceCode
                    dr("DeviceId") = 2
                    dr.EndEdit()
                    LocalDataset.Tables("LogRecords").Rows.Add(dr)

                End If
                Dim SplecialTimeEndDV As New DataView(LocalDataset.Tables("LogRecords"), "logDate =#" & endDateSplecialTime & "# ", "", DataViewRowState.CurrentRows)
                If SplecialTimeEndDV.Count = 0 Then
                    Dim dr As DataRow
                    dr = LocalDataset.Tables("LogRecords").NewRow()
                    dr.BeginEdit()
                    dr("LogDate") = endDateSplecialTime
                    dr("Direction") = "out"
                    dr("DeviceSName") = "OD"
                    dr("UserId") = EmployeeDeviceCode
                    dr("DeviceId") = 2
                    dr.EndEdit()
                    LocalDataset.Tables("LogRecords").Rows.Add(dr)

                End If

                ' A null second slot is set to empty strings in the local copy so that the Trim
                ' test below can compare it with "". EndTime2 is blanked together with BeginTime2.
                If IsDBNull(LocalDataset.Tables("SpecialEntriesDetails").Rows(0)("BeginTime2")) Then
                    LocalDataset.Tables("SpecialEntriesDetails").Rows(0)("BeginTime2") = ""
                    LocalDataset.Tables("SpecialEntriesDetails").Rows(0)("EndTime2") = ""
                End If
                ' The second time slot gets the same treatment as the first: rollover past
                ' midnight and the duplicate-timestamp check for each punch.
                If Not Trim(LocalDataset.Tables("SpecialEntriesDetails").Rows(0)("BeginTime2")) = "" Then
                    Dim startDateSplecialTime2 As String = CDate(AttendanceDate + " " & LocalDataset.Tables("SpecialEntriesDetails").Rows(0)("BeginTime2")).ToString("yyyy-MM-dd HH:mm:ss")
                    Dim endDateSplecialTime2 As String = CDate(AttendanceDate + " " & LocalDataset.Tables("SpecialEntriesDetails").Rows(0)("EndTime2")).ToString("yyyy-MM-dd HH:mm:ss")
                    If CDate(startDateSplecialTime2) > CDate(endDateSplecialTime2) Then

                        endDateSplecialTime2 = DateAdd(DateInterval.Day, 1, CDate(endDateSplecialTime2)).ToString("yyyy-MM-dd HH:mm:ss")

                    End If

                    Dim SplecialTimeStartDV2 As New DataView(LocalDataset.Tables("LogRecords"), "logDate =#" & startDateSplecialTime2 & "# ", "", DataViewRowState.CurrentRows)
                    If SplecialTimeStartDV2.Count = 0 Then
                        Dim dr As DataRow
                        dr = LocalDataset.Tables("LogRecords").NewRow()
                        dr.BeginEdit()
                        dr("LogDate") = startDateSplecialTime2
                        dr("Direction") = "in"
                        dr("DeviceSName") = "OD"
                        dr("UserId") = EmployeeDeviceCode
                        dr("DeviceId") = 2
                        dr.EndEdit()
                        LocalDataset.Tables("LogRecords").Rows.Add(dr)

                    End If
                    Dim SplecialTimeEndDV2 As New DataView(LocalDataset.Tables("LogRecords"), "logDate =#" & endDateSplecialTime2 & "# ", "", DataViewRowState.CurrentRows)
                    If SplecialTimeEndDV2.Count = 0 Then
                        Dim dr As DataRow
                        dr = LocalDataset.Tables("LogRecords").NewRow()
                        dr.BeginEdit()
                        dr("LogDate") = endDateSplecialTime2
                        dr("Direction") = "out"
                        dr("DeviceSName") = "OD"
                        dr("UserId") = EmployeeDeviceCode
                        dr("DeviceId") = 2
                        dr.EndEdit()
                        LocalDataset.Tables("LogRecords").Rows.Add(dr)

                    End If


                End If
            End If

        End If

        'attendance log by previous day
        dt = New DataTable
        dt = EmployeeDataSet.Tables("AttendanceLogs")
        ' Covers the previous day and the attendance day, sorted ascending, so any record for the
        ' previous day comes first.
        dv = New DataView(dt, " AttendanceDate >= #" & DateAdd(DateInterval.Day, -1, CDate(AttendanceDate)).ToString("yyyy-MM-dd") & "# and AttendanceDate <= #" & AttendanceDate & "#", " AttendanceDate asc ", DataViewRowState.CurrentRows)
        dt = dv.ToTable()
        dt.TableName = "AttendanceLogs"
        LocalDataset.Tables.Add(dt)

        ' Reads only the first row of MasterSettings. When IsFixedShift is true, none of the three
        ' shift tables is added, so code that reads LocalDataset must not expect them.
        If Not CBool(GlobalDataset.Tables("MasterSettings").Rows(0)("IsFixedShift")) Then
            'shiftrosters
            dt = New DataTable
            dt = EmployeeDataSet.Tables("EmpShiftFromRosters")
            ' The two opposite bounds on the same date together make an exact match on ShiftDate.
            dv = New DataView(dt, " ShiftDate <= #" & AttendanceDate & "# and ShiftDate >= #" & AttendanceDate & "#", "", DataViewRowState.CurrentRows)
            dt = dv.ToTable()
            dt.TableName = "EmpShiftFromRosters"
            LocalDataset.Tables.Add(dt)

            'employeeshift
            dt = New DataTable
            dt = EmployeeDataSet.Tables("EmployeeShift")
            ' Keeps assignments whose FromDate to ToDate range includes the date, inclusive.
            dv = New DataView(dt, " FromDate <= #" & AttendanceDate & "# and ToDate >= #" & AttendanceDate & "#", "", DataViewRowState.CurrentRows)
            dt = dv.ToTable()
            dt.TableName = "EmployeeShift"
            LocalDataset.Tables.Add(dt)

            'departmentshifts
            dt = New DataTable
            dt = EmployeeDataSet.Tables("Departmentshift")
            dv = New DataView(dt, " FromDate <= #" & AttendanceDate & "# and ToDate >= #" & AttendanceDate & "#", "", DataViewRowState.CurrentRows)
            dt = dv.ToTable()
            dt.TableName = "Departmentshift"
            LocalDataset.Tables.Add(dt)
        End If

    End Sub
    ''' <summary>
    ''' Returns True if at least one AttendanceLogs row has exactly this AttendanceDate.
    ''' </summary>
    Public Shared Function CheckAttendanceLogExists(ByVal AttendanceDate As String, ByVal EmployeeDataSet As DataSet) As Boolean
        Dim AttendanceLogExistDV As New DataView(EmployeeDataSet.Tables("AttendanceLogs"), " AttendanceDate = #" + AttendanceDate + "#", "", DataViewRowState.CurrentRows)
        If AttendanceLogExistDV.Count > 0 Then
            Return True
        End If
        Return False
    End Function
    Public Shared Function CheckAttendanceLogExistsNew(ByVal AttendanceDate As String, ByVal EmployeeDataSet As DataSet, ByRef AttendanceLogId As Integer) As Boolean
        Dim AttendanceLogExistDV As New DataView(EmployeeDataSet.Tables("AttendanceLogs"), " AttendanceDate = #" + AttendanceDate + "#", "", DataViewRowState.CurrentRows)
        If AttendanceLogExistDV.Count > 0 Then
            ' With more than one match, the id comes from the first row in the view. The view has
            ' no sort, so this follows the order of the underlying table.
            AttendanceLogId = CInt(AttendanceLogExistDV(0)("AttendanceLogId"))
            Return True

        End If
        ' Sets the id to zero when nothing matches, so the caller does not keep an earlier value
        ' of the ByRef argument.
        AttendanceLogId = 0
        Return False
    End Function


End Class
