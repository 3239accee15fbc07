Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Collections
Imports eTimeTrackLiteLibrary.Data
Imports eTimeTrackLiteLibrary.Data.Master
Imports eTimeTrackLiteLibrary.Data.Common
Imports eTimeTrackLiteLibrary.Utilities

''' <summary>
''' Shared helpers that read attendance logs and write per-employee, per-date overrides into
''' AttendanceLogUpdateDetails, copying each change onto the matching AttendanceLogs row. Each
''' method calls setupDB first and UnloadDB(False) in Finally, so the unload runs on both success
''' and failure. Errors are reported through the ByRef ErrorObj rather than thrown to the caller.
''' </summary>
Public Class AttendenceManagement
    Inherits DatabaseConnection

#Region "Method"

    ''' <summary>
    ''' Returns attendance rows for the listed companies within the date range, together with each
    ''' row's override columns. ObjCompanyIdList is placed inside IN(...) as it stands, so it must
    ''' be a comma-separated list of ids. FilterExpression must already be a complete condition,
    ''' such as "1=1", because the date clause is appended after " and ".
    ''' </summary>
    Public Shared Sub GetEmployeeAttendenceDetails(ByVal StartDate As System.DateTime, ByVal EndDate As System.DateTime, ByRef objdataview As System.Data.DataView, ByVal ObjCompanyIdList As String, ByVal FilterExpression As String, ByVal AccessI As Boolean, ByRef objError As ErrorObj)
        Try

            setupDB()
            ' Both bounds are inclusive and are written as #yyyy-MM-dd# Access date literals. The
            ' date is formatted explicitly, so the literal does not depend on the machine's date
            ' format.
            FilterExpression = FilterExpression & " and ( AttendanceDate >=#" & StartDate.ToString("yyyy-MM-dd") & "#  And  AttendanceDate <=#" & EndDate.ToString("yyyy-MM-dd") & "# )"
            Dim CmdEmployeeNames As New OleDbCommand
            ' This clause is only added when AccessI is False, and CInt(False) is 0 in VB, so it
            ' always reads "CompanyIsVisible<>0" and hides companies marked invisible. When
            ' AccessI is True, no visibility filter is applied.
            If AccessI = False Then
                ' The LEFT OUTER JOIN keeps logs that have no override row; their
                ' AttendanceOverTime, AttendanceRemarks, OTPreserved and AttendanceLogUpdateId
                ' come back as null. Rows are sorted newest date first, then by StringCode and
                ' NumericCode.
                CmdEmployeeNames.CommandText = "select b.*,AttendanceOverTime,AttendanceRemarks,OTPreserved,AttendanceLogUpdateId from(select * from ( " & vw_AttendanceLogs & " )" & " " & " a  where RecordStatus =1 and a.CompanyId In(" & ObjCompanyIdList & ") And CompanyIsVisible<>" & CInt(AccessI) & " and " & FilterExpression & " )b LEFT OUTER JOIN AttendanceLogUpdateDetails ON b.EmployeeId = AttendanceLogUpdateDetails.EmployeeId AND b.AttendanceDate = AttendanceLogUpdateDetails.AttendanceDate order By b.AttendanceDate Desc,StringCode,NumericCode"
            Else
                CmdEmployeeNames.CommandText = "select b.*,AttendanceOverTime,AttendanceRemarks,OTPreserved,AttendanceLogUpdateId from(select * from ( " & vw_AttendanceLogs & " )" & " " & " a  where RecordStatus =1 and a.CompanyId In(" & ObjCompanyIdList & ") And " & FilterExpression & " )b LEFT OUTER JOIN AttendanceLogUpdateDetails ON b.EmployeeId = AttendanceLogUpdateDetails.EmployeeId AND b.AttendanceDate = AttendanceLogUpdateDetails.AttendanceDate order By b.AttendanceDate Desc,StringCode,NumericCode"
            End If
            Dim DsEmployeeNames As New DataSet
            MyFill(CmdEmployeeNames, DsEmployeeNames)
            ' objdataview is assigned only when the fill succeeds; on an exception it keeps
            ' whatever the caller passed in. Unlike the other methods here, the error message is
            ' the full Ex.ToString(), stack trace included.
            objdataview = DsEmployeeNames.Tables(0).DefaultView
        Catch Ex As Exception
            objError.Message = Ex.ToString()
        Finally
            UnloadDB(False)
        End Try

    End Sub

    ''' <summary>
    ''' For each AttendanceLogId, stores the overtime minutes in the override table and in the log
    ''' row. When IsPreserved is True, the same value also goes into OTPreserved and OverTimeE.
    ''' Otherwise both are set to -1, the same value DeletePreservedOverTime writes to clear a
    ''' preserved figure.
    ''' </summary>
    Public Shared Sub UpdateOverTime(ByVal arrAttendanceLogsId As ArrayList, ByVal OverTimeMin As String, ByVal IsPreserved As Boolean, ByRef objErrorObj As ErrorObj)
        Try
            ' A non-numeric value sets the message, and the check below then returns before any
            ' database work. That check also returns if the caller passes in an ErrorObj whose
            ' message is already non-empty, so callers must clear it first. Exit Sub inside Try
            ' still runs Finally, so UnloadDB(False) is called even though setupDB never ran.
            If Not CommonFunctions.ValidateNumeric(Trim(OverTimeMin)) Then
                objErrorObj.Message = "Please enter OverTime Minutes as a Numeric value only."
            End If

            If objErrorObj.Message <> "" Then
                Exit Sub
            End If
            setupDB()
            Dim i As Integer = 0
            Dim CmdGetEmployeeDateVal As New OleDbCommand()
            ' Ids are processed one at a time. Rows(0) throws if an id has no log row; the
            ' exception is caught and the remaining ids are skipped, while ids before it stay
            ' updated.
            Do While arrAttendanceLogsId.Count > i
                CmdGetEmployeeDateVal = New OleDbCommand("select EmployeeId,AttendanceDate from  AttendanceLogs where AttendanceLogId=" & arrAttendanceLogsId(i) & "")
                Dim ds As DataSet = New DataSet()
                MyFill(CmdGetEmployeeDateVal, ds)
                ' The count decides between UPDATE and INSERT, so this method only inserts when no
                ' override row exists yet for that employee and date.
                Dim CmdCheckEmployeeAttDateExist As New OleDbCommand("select count(1) from  AttendanceLogUpdateDetails where  EmployeeId=" & ds.Tables(0).Rows(0).Item("EmployeeId").ToString() & " and AttendanceDate=#" & CDate(ds.Tables(0).Rows(0).Item("AttendanceDate").ToString()).ToString("yyyy-MM-dd") & "#")
                Dim IsAttDateExist As Boolean = False
                MyExecuteScalar(CmdCheckEmployeeAttDateExist, IsAttDateExist)
                If IsPreserved Then
                    If IsAttDateExist Then
                        CmdGetEmployeeDateVal = New OleDbCommand("Update AttendanceLogUpdateDetails set AttendanceOverTime='" & Trim(OverTimeMin) & "',OTPreserved='" & Trim(OverTimeMin) & "' where EmployeeId=" & ds.Tables(0).Rows(0).Item("EmployeeId").ToString() & " and AttendanceDate=#" & CDate(ds.Tables(0).Rows(0).Item("AttendanceDate").ToString()).ToString("yyyy-MM-dd") & "#")
                    Else
                        ' EmployeeId and the date are inserted as quoted text; the date uses the
                        ' same yyyy-MM-dd form as the # literals used for lookups.
                        CmdGetEmployeeDateVal = New OleDbCommand("Insert Into AttendanceLogUpdateDetails(EmployeeId,AttendanceDate,AttendanceOverTime,OTPreserved) Values('" & ds.Tables(0).Rows(0).Item("EmployeeId").ToString() & "','" & CDate(ds.Tables(0).Rows(0).Item("AttendanceDate").ToString()).ToString("yyyy-MM-dd") & "','" & Trim(OverTimeMin) & "','" & Trim(OverTimeMin) & "')")
                    End If

                ElseIf IsAttDateExist Then
                    CmdGetEmployeeDateVal = New OleDbCommand("Update AttendanceLogUpdateDetails set AttendanceOverTime='" & Trim(OverTimeMin) & "',OTPreserved=-1 where EmployeeId=" & ds.Tables(0).Rows(0).Item("EmployeeId").ToString() & " and AttendanceDate=#" & CDate(ds.Tables(0).Rows(0).Item("AttendanceDate").ToString()).ToString("yyyy-MM-dd") & "#")

                Else
                    CmdGetEmployeeDateVal = New OleDbCommand("Insert Into AttendanceLogUpdateDetails(EmployeeId,AttendanceDate,AttendanceOverTime,OTPreserved) Values('" & ds.Tables(0).Rows(0).Item("EmployeeId").ToString() & "','" & CDate(ds.Tables(0).Rows(0).Item("AttendanceDate").ToString()).ToString("yyyy-MM-dd") & "','" & Trim(OverTimeMin) & "','-1')")
                End If
                ' Runs whichever of the four override commands was chosen above.
                MyExecuteNonQuery(CmdGetEmployeeDateVal)
                ' The log row is then updated directly by its id, using the same pairing of
                ' OverTime with OverTimeE that OTPreserved received.
                If IsPreserved Then
                    CmdGetEmployeeDateVal = New OleDbCommand("Update AttendanceLogs set " & "OverTime='" & Trim(OverTimeMin) & "',OverTimeE='" & Trim(OverTimeMin) & "'where AttendanceLogId=" & arrAttendanceLogsId(i))
                Else
                    CmdGetEmployeeDateVal = New OleDbCommand("Update AttendanceLogs set " & "OverTime='" & Trim(OverTimeMin) & "',OverTimeE=-1 where AttendanceLogId=" & arrAttendanceLogsId(i))
                End If
                MyExecuteNonQuery(CmdGetEmployeeDateVal)
                i = i + 1
            Loop

        Catch Ex As Exception
            objErrorObj.Message = Ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' For each log id, sets OTPreserved and OverTimeE to -1, leaving AttendanceOverTime and
    ''' OverTime untouched. If there is no override row for that employee and date, the first UPDATE
    ''' changes nothing and no row is inserted. An id with no log row makes Rows(0) throw, which
    ''' stops the loop as in UpdateOverTime.
    ''' </summary>
    Public Shared Sub DeletePreservedOverTime(ByVal arrAttendanceLogsId As ArrayList, ByRef objErrorObj As ErrorObj)
        Try
            setupDB()
            Dim i As Integer = 0
            Dim CmdGetEmployeeDateVal As New OleDbCommand()
            Do While arrAttendanceLogsId.Count > i
                CmdGetEmployeeDateVal = New OleDbCommand("select EmployeeId,AttendanceDate from  AttendanceLogs where AttendanceLogId=" & arrAttendanceLogsId(i) & "")
                Dim ds As DataSet = New DataSet()
                MyFill(CmdGetEmployeeDateVal, ds)
                CmdGetEmployeeDateVal = New OleDbCommand("Update AttendanceLogUpdateDetails set OTPreserved=-1 where EmployeeId=" & ds.Tables(0).Rows(0).Item("EmployeeId").ToString() & " and AttendanceDate=#" & CDate(ds.Tables(0).Rows(0).Item("AttendanceDate").ToString()).ToString("yyyy-MM-dd") & "#")
                MyExecuteNonQuery(CmdGetEmployeeDateVal)
                CmdGetEmployeeDateVal = New OleDbCommand("Update AttendanceLogs set OverTimeE=-1 where AttendanceLogId=" & arrAttendanceLogsId(i))
                MyExecuteNonQuery(CmdGetEmployeeDateVal)
                i = i + 1
            Loop

        Catch Ex As Exception
            objErrorObj.Message = Ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the remark to the override table and to the log row for each id. Unlike the overtime
    ''' methods, the remark text is sent as a parameter rather than concatenated into the SQL.
    ''' </summary>
    Public Shared Sub UpdateAttRemarks(ByVal arrAttendanceLogsId As ArrayList, ByVal Remarks As String, ByRef objErrorObj As ErrorObj)
        Try
            setupDB()
            Dim i As Integer = 0
            Dim CmdGetEmployeeDateVal As New OleDbCommand()
            Do While arrAttendanceLogsId.Count > i
                CmdGetEmployeeDateVal = New OleDbCommand("select EmployeeId,AttendanceDate from  AttendanceLogs where AttendanceLogId=" & arrAttendanceLogsId(i) & "")
                Dim ds As DataSet = New DataSet()
                MyFill(CmdGetEmployeeDateVal, ds)
                Dim CmdCheckEmployeeAttDateExist As New OleDbCommand("select count(1) from  AttendanceLogUpdateDetails  where EmployeeId=" & ds.Tables(0).Rows(0).Item("EmployeeId").ToString() & " and AttendanceDate=#" & CDate(ds.Tables(0).Rows(0).Item("AttendanceDate").ToString()).ToString("yyyy-MM-dd") & "#")
                Dim IsAttDateExist As Boolean = False
                MyExecuteScalar(CmdCheckEmployeeAttDateExist, IsAttDateExist)
                If IsAttDateExist Then
                    CmdGetEmployeeDateVal = New OleDbCommand("Update AttendanceLogUpdateDetails set AttendanceRemarks=? where EmployeeId=" & ds.Tables(0).Rows(0).Item("EmployeeId").ToString() & " and AttendanceDate=#" & CDate(ds.Tables(0).Rows(0).Item("AttendanceDate").ToString()).ToString("yyyy-MM-dd") & "#")
                    ' OleDb binds ? placeholders by position, so the "@AttendanceRemarks" name
                    ' plays no part; only the order in which parameters are added matters.
                    CmdGetEmployeeDateVal.Parameters.AddWithValue("@AttendanceRemarks", Trim(Remarks))
                    MyExecuteNonQuery(CmdGetEmployeeDateVal)
                Else
                    ' A new override row created only for a remark gets AttendanceOverTime '0' and
                    ' OTPreserved '-1', the same -1 the overtime methods use when nothing is
                    ' preserved.
                    CmdGetEmployeeDateVal = New OleDbCommand("Insert Into AttendanceLogUpdateDetails(EmployeeId,AttendanceDate,AttendanceOverTime,OTPreserved,AttendanceRemarks) Values('" & ds.Tables(0).Rows(0).Item("EmployeeId").ToString() & "','" & CDate(ds.Tables(0).Rows(0).Item("AttendanceDate").ToString()).ToString("yyyy-MM-dd") & "','0','-1',?)")
                    CmdGetEmployeeDateVal.Parameters.AddWithValue("@AttendanceRemarks", Trim(Remarks))
                    MyExecuteNonQuery(CmdGetEmployeeDateVal)
                End If
                ' The log row gets the same trimmed remark, so both tables stay in step for this
                ' id.
                CmdGetEmployeeDateVal = New OleDbCommand("Update AttendanceLogs set " & "Remarks=? where AttendanceLogId=" & arrAttendanceLogsId(i))
                CmdGetEmployeeDateVal.Parameters.AddWithValue("@Remarks", Trim(Remarks))
                MyExecuteNonQuery(CmdGetEmployeeDateVal)
                i = i + 1
            Loop

        Catch Ex As Exception
            objErrorObj.Message = Ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the AttendanceLogId of the first log for this employee and date, or 0 when there is
    ''' none. It also returns 0 on error, so callers must check objErrorObj to tell the two cases
    ''' apart. Returning from inside Try still runs Finally before the value reaches the caller.
    ''' </summary>
    Public Shared Function GetAttLogIdByEmployeeIdAndAttDate(ByVal EmployeeId As Integer, ByVal AttendanceDate As Date, ByRef objErrorObj As ErrorObj) As Integer
        Try
            setupDB()
            Dim CmdDetails As New OleDbCommand("Select AttendanceLogId from AttendanceLogs Where EmployeeId=" & EmployeeId & " and AttendanceDate= #" & AttendanceDate.ToString("yyyy-MM-dd") & "#")
            Dim drDetails As OleDbDataReader = MyExecuteReader(CmdDetails)
            If drDetails.Read() Then
                Return CInt(drDetails("AttendanceLogId"))
            Else
                Return 0
            End If
        Catch ex As Exception
            objErrorObj.Message = ex.Message
            Return 0
        Finally
            UnloadDB(False)
        End Try
    End Function

    ''' <summary>
    ''' FromDate and ToDate are parsed with CDate under the current culture; a string that cannot be
    ''' parsed throws, and the message is returned in varErrorObj. Rows are sorted newest date
    ''' first, then by StringCode and NumericCode.
    ''' </summary>
    Public Shared Sub LoadPayrollExportData(ByVal FromDate As String, ByVal ToDate As String, ByRef SourceDataSet As DataSet, ByRef varErrorObj As ErrorObj)
        Try
            DatabaseConnection.setupDB()
            Dim CmdAttList As New OleDbCommand
            CmdAttList.CommandText = "SELECT  AttendanceDate,InDeviceId,OutDeviceId, MissedOutPunch,InTime, OutTime,EmployeeCode" & " FROM   AttendanceLogs INNER JOIN Employees ON AttendanceLogs.EmployeeId = Employees.EmployeeId where AttendanceDate>=#" & CDate(FromDate).ToString("yyyy-MM-dd") & "# and AttendanceDate<=#" & CDate(ToDate).ToString("yyyy-MM-dd") & "# order By AttendanceDate Desc,StringCode,NumericCode"
            ' The caller's DataSet is replaced only after both dates have been parsed, so a parse
            ' failure leaves the original reference unchanged.
            SourceDataSet = New DataSet
            DatabaseConnection.MyFill(CmdAttList, SourceDataSet)

        Catch ex As Exception
            varErrorObj.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub


    ''' <summary>
    ''' Appends one AttendenceLogs object per log on the given date to the caller's list. The list
    ''' must already exist and is not cleared first. CInt, CDate, CStr and CDbl throw on DBNull, so
    ''' a null in any of these columns ends the read, and the rows before it stay in the list.
    ''' </summary>
    Public Shared Sub GetAttendanceLogDetailsByAttDate(ByVal AttDate As String, ByRef objAttendenceLogsList As ArrayList, ByRef varErrorObj As ErrorObj)
        Try
            DatabaseConnection.setupDB()
            Dim strSQL As String = ""
            Dim objAttendenceLogs As AttendenceLogs
            strSQL = "SELECT * FROM   AttendanceLogs  where AttendanceDate=#" & CDate(AttDate).ToString("yyyy-MM-dd") & "#"

            Dim CmdAttID As New OleDbCommand(strSQL)
            Dim AttDR As OleDbDataReader
            AttDR = MyExecuteReader(CmdAttID)

            While AttDR.Read
                objAttendenceLogs = New AttendenceLogs
                objAttendenceLogs.AttendanceLogId = CInt(AttDR("AttendanceLogId"))
                objAttendenceLogs.AttendanceDate = CDate(AttDR("AttendanceDate"))
                objAttendenceLogs.EmployeeId = CInt(AttDR("EmployeeId"))
                objAttendenceLogs.InTime = CDate(AttDR("InTime"))
                objAttendenceLogs.InDeviceId = CStr(AttDR("InDeviceId"))
                objAttendenceLogs.OutTime = CDate(AttDR("OutTime"))
                objAttendenceLogs.OutDeviceId = CStr(AttDR("OutDeviceId"))
                objAttendenceLogs.Duration = CInt(AttDR("Duration"))
                objAttendenceLogs.LateBy = CInt(AttDR("LateBy"))
                objAttendenceLogs.EarlyBy = CInt(AttDR("EarlyBy"))
                objAttendenceLogs.IsOnLeave = CStr(AttDR("IsOnLeave"))
                objAttendenceLogs.LeaveType = CStr(AttDR("LeaveType"))
                objAttendenceLogs.LeaveDuration = CDbl(AttDR("LeaveDuration"))
                objAttendenceLogs.OverTime = CInt(AttDR("OverTime"))
                objAttendenceLogs.SpecialOffDuration = CInt(AttDR("SpecialOffDuration"))
                objAttendenceLogs.SpecialOffRemark = CStr(AttDR("SpecialOffRemark"))
                objAttendenceLogs.SpecialOffType = CStr(AttDR("SpecialOffType"))
                objAttendenceLogs.IsonSpecialOff = CStr(AttDR("IsonSpecialOff"))
                objAttendenceLogs.P1Status = CStr(AttDR("P1Status"))
                objAttendenceLogs.P2Status = CStr(AttDR("P2Status"))
                objAttendenceLogs.P3Status = CStr(AttDR("P3Status"))

                objAttendenceLogs.StatusCode = CStr(AttDR("StatusCode"))
                objAttendenceLogs.Status = CStr(AttDR("Status"))

                objAttendenceLogs.Absent = CDbl(AttDR("Absent"))
                objAttendenceLogs.Present = CDbl(AttDR("Present"))
                objAttendenceLogs.ShiftId = CInt(AttDR("ShiftId"))
                objAttendenceLogs.PunchRecords = CStr(AttDR("PunchRecords"))

                objAttendenceLogs.LeaveRemarks = CStr(AttDR("LeaveRemarks"))

                objAttendenceLogs.Holiday = CInt(AttDR("Holiday"))
                objAttendenceLogs.WeeklyOff = CInt(AttDR("WeeklyOff"))
                ' Sets AttendanceLogId a second time with the same value that was assigned at the
                ' start of the row.
                objAttendenceLogs.AttendanceLogId = CInt(AttDR("AttendanceLogId"))

                objAttendenceLogsList.Add(objAttendenceLogs)

            End While
        Catch ex As Exception
            varErrorObj.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

#End Region

End Class
