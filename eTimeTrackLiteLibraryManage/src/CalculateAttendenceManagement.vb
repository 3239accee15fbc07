Imports eTimeTrackLiteLibrary.Data.Common
Imports eTimeTrackLiteLibrary.Data.Master
Imports System.Data.OleDb

Partial Public Class CalculateAttendenceManagement
    Inherits DatabaseConnection

    ''' <summary>
    ''' Hands back through dsDataSet a new DataSet whose first table has the AttendanceLogs columns
    ''' and no rows. The query fetches at most one row so that MyFill can build the column schema.
    ''' The row-limiting syntax depends on DBTypeCode: one code uses rownum and the other two use
    ''' TOP 1. CalculateEmployeeAttendance uses the result as a staging table for rows it inserts
    ''' later.
    ''' </summary>
    Public Shared Sub GetAttendanceLogEmptyTable(ByRef dsDataSet As DataSet)
        dsDataSet = New DataSet
        Dim cmdExcute As New OleDbCommand

        Select Case DBTypeCode

            Case "123"
                cmdExcute.CommandText = "SELECT  * FROM attendancelogs where rownum < 2 "

            Case "789"
                cmdExcute.CommandText = "SELECT TOP 1 * FROM attendancelogs "

            Case "319"
                cmdExcute.CommandText = "SELECT TOP 1 * FROM attendancelogs "
        End Select

        MyFill(cmdExcute, dsDataSet)
        dsDataSet.Tables(0).Rows.Clear()
    End Sub
    ''' <summary>
    ''' Replaces stored attendance rows with freshly computed ones. The ids queued in the delete
    ''' command are removed first, then each row of the first table of dsAttendanceLogs is inserted.
    ''' Overtime and remarks come from a matching updated-detail row when one exists. Any exception
    ''' stops the loop, leaves earlier deletes and inserts in place, and is reported as the message
    ''' of a new ErrorObj. The connection is unloaded in Finally either way.
    ''' </summary>
    Public Shared Sub InsertInToAttendanceLogs(ByVal dsAttendanceLogs As DataSet, ByRef objError As ErrorObj, ByVal objOleDBDeleteCommand As OleDbCommand, ByVal FromDate As DateTime, ByVal ToDate As DateTime, ByVal EmployeeDataSet As DataSet)

        Try
            setupDB()

            Dim Message As String = ""
            Dim iCount As Integer = 0
            ' On entry the delete command's text holds only a comma-separated id list built by
            ' CalculateEmployeeAttendance, such as "12,15". These lines turn it into "Delete from
            ' AttendanceLogs where AttendanceLogId in (12,15)". An empty list skips the delete, so
            ' an "in ()" clause is never sent.
            If Not String.IsNullOrEmpty(objOleDBDeleteCommand.CommandText) Then
                Dim strexecute = "Delete  from AttendanceLogs where AttendanceLogId in ("
                objOleDBDeleteCommand.CommandText = strexecute + objOleDBDeleteCommand.CommandText
                objOleDBDeleteCommand.CommandText += ")"
                MyExecuteNonQuery(objOleDBDeleteCommand)
            End If
            ' One command object serves both the detail-row updates and the inserts; its text is
            ' replaced each time and its parameters are cleared around each insert.
            Dim objOleDBCommand As New OleDbCommand

            For iCount = 0 To dsAttendanceLogs.Tables(0).Rows.Count - 1
                Dim drAttendanceLogsUpdatedDetail As DataRow = Nothing
                Dim AttendanceOverTime As Integer = dsAttendanceLogs.Tables(0).Rows(iCount)("OverTime")
                Dim OTPreserved As Integer = dsAttendanceLogs.Tables(0).Rows(iCount)("OverTimeE")
                Dim MsgRemarks As String = ""
                ' The detail row is looked up by employee and yyyy-MM-dd date text in the
                ' AttendanceUpdatedLogs table of EmployeeDataSet. Nothing means no update exists
                ' for that day, so the computed overtime and empty remarks are used.
                drAttendanceLogsUpdatedDetail = CalculateAttendenceManagement.GetAttendanceUpdatedDetail(CDate(dsAttendanceLogs.Tables(0).Rows(iCount)("AttendanceDate")).ToString("yyyy-MM-dd"), EmployeeDataSet.Tables("AttendanceUpdatedLogs"), dsAttendanceLogs.Tables(0).Rows(iCount)("EmployeeId"))
                If drAttendanceLogsUpdatedDetail Is Nothing Then
                Else

                    ' Remarks are taken from the detail row whichever overtime branch runs below;
                    ' DBNull becomes an empty string.
                    If IsDBNull(drAttendanceLogsUpdatedDetail("AttendanceRemarks")) Then
                        MsgRemarks = ""
                    Else
                        MsgRemarks = drAttendanceLogsUpdatedDetail("AttendanceRemarks")
                    End If


                    ' An OTPreserved value other than "-1" means the stored AttendanceOverTime and
                    ' OTPreserved replace the computed pair. For example, computed OverTime 30
                    ' with a detail row holding 45 and 0 inserts 45 and 0.
                    If drAttendanceLogsUpdatedDetail("OTPreserved") <> "-1" Then
                        AttendanceOverTime = drAttendanceLogsUpdatedDetail("AttendanceOverTime")
                        OTPreserved = drAttendanceLogsUpdatedDetail("OTPreserved")

                    Else

                        ' With the "-1" marker, the computed overtime is written back into the
                        ' detail row and the marker is kept, so the next recalculation again uses
                        ' fresh values. The date is sent as a #yyyy-MM-dd# literal.
                        objOleDBCommand.CommandText = "Update AttendanceLogUpdateDetails set AttendanceOverTime='" & Trim(AttendanceOverTime) & "',OTPreserved='-1' where EmployeeId =" + dsAttendanceLogs.Tables(0).Rows(iCount)("EmployeeId").ToString + " and AttendanceDate=#" + CDate(dsAttendanceLogs.Tables(0).Rows(iCount)("AttendanceDate").ToString).ToString("yyyy-MM-dd") + "#"
                        MyExecuteNonQuery(objOleDBCommand)

                    End If

                End If

                Dim drLog As DataRow = dsAttendanceLogs.Tables(0).Rows(iCount)
                objOleDBCommand.Parameters.Clear()
                ' OleDb binds ? placeholders by position, not by the @ names. The 33 AddWithValue
                ' calls below must therefore follow this column list exactly, and adding or moving
                ' a column means changing both.
                objOleDBCommand.CommandText = "Insert into AttendanceLogs(AttendanceDate,EmployeeId,InTime,InDeviceId,OutTime,OutDeviceId,Duration,LateBy,EarlyBy,IsOnLeave,LeaveTypeId, LeaveType,LeaveDuration,LeaveRemarks,PunchRecords,ShiftId,Status,StatusCode,P1Status,P2Status,P3Status,IsonSpecialOff,SpecialOffType,SpecialOffRemark,SpecialOffDuration,OverTime,OverTimeE,Holiday,WeeklyOff,Absent,Present,MissedOutPunch,Remarks) values( "
                objOleDBCommand.CommandText += "?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
                objOleDBCommand.Parameters.AddWithValue("@AttendanceDate", CDate(drLog("AttendanceDate")).ToString("yyyy-MM-dd"))
                objOleDBCommand.Parameters.AddWithValue("@EmployeeId", drLog("EmployeeId"))
                ' Text columns pass through TextOf, so Nothing and DBNull are stored as empty
                ' strings; numeric and flag columns are passed as read, DBNull included.
                objOleDBCommand.Parameters.AddWithValue("@InTime", TextOf(drLog("InTime")))
                objOleDBCommand.Parameters.AddWithValue("@InDeviceId", TextOf(drLog("InDeviceId")))
                objOleDBCommand.Parameters.AddWithValue("@OutTime", TextOf(drLog("OutTime")))
                objOleDBCommand.Parameters.AddWithValue("@OutDeviceId", TextOf(drLog("OutDeviceId")))
                objOleDBCommand.Parameters.AddWithValue("@Duration", drLog("Duration"))
                objOleDBCommand.Parameters.AddWithValue("@LateBy", drLog("LateBy"))
                objOleDBCommand.Parameters.AddWithValue("@EarlyBy", drLog("EarlyBy"))
                objOleDBCommand.Parameters.AddWithValue("@IsOnLeave", drLog("IsOnLeave"))
                objOleDBCommand.Parameters.AddWithValue("@LeaveTypeId", drLog("LeaveTypeId"))
                objOleDBCommand.Parameters.AddWithValue("@LeaveType", TextOf(drLog("LeaveType")))
                objOleDBCommand.Parameters.AddWithValue("@LeaveDuration", drLog("LeaveDuration"))
                objOleDBCommand.Parameters.AddWithValue("@LeaveRemarks", drLog("LeaveRemarks").ToString)
                objOleDBCommand.Parameters.AddWithValue("@PunchRecords", TextOf(drLog("PunchRecords")))
                objOleDBCommand.Parameters.AddWithValue("@ShiftId", drLog("ShiftId"))
                objOleDBCommand.Parameters.AddWithValue("@Status", TextOf(drLog("Status")))
                objOleDBCommand.Parameters.AddWithValue("@StatusCode", TextOf(drLog("StatusCode")))
                objOleDBCommand.Parameters.AddWithValue("@P1Status", TextOf(drLog("P1Status")))
                objOleDBCommand.Parameters.AddWithValue("@P2Status", TextOf(drLog("P2Status")))
                objOleDBCommand.Parameters.AddWithValue("@P3Status", TextOf(drLog("P3Status")))
                objOleDBCommand.Parameters.AddWithValue("@IsonSpecialOff", drLog("IsonSpecialOff"))
                objOleDBCommand.Parameters.AddWithValue("@SpecialOffType", TextOf(drLog("SpecialOffType")))
                objOleDBCommand.Parameters.AddWithValue("@SpecialOffRemark", drLog("SpecialOffRemark").ToString)
                objOleDBCommand.Parameters.AddWithValue("@SpecialOffDuration", drLog("SpecialOffDuration"))
                objOleDBCommand.Parameters.AddWithValue("@OverTime", AttendanceOverTime)
                objOleDBCommand.Parameters.AddWithValue("@OverTimeE", OTPreserved)
                objOleDBCommand.Parameters.AddWithValue("@Holiday", drLog("Holiday"))
                objOleDBCommand.Parameters.AddWithValue("@WeeklyOff", drLog("WeeklyOff"))
                objOleDBCommand.Parameters.AddWithValue("@Absent", drLog("Absent"))
                objOleDBCommand.Parameters.AddWithValue("@Present", drLog("Present"))
                objOleDBCommand.Parameters.AddWithValue("@MissedOutPunch", drLog("MissedOutPunch"))
                objOleDBCommand.Parameters.AddWithValue("@Remarks", MsgRemarks)
                MyExecuteNonQuery(objOleDBCommand)
                objOleDBCommand.Parameters.Clear()

            Next
        Catch ex As Exception
            objError = New ErrorObj
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try

    End Sub
    ''' <summary>
    ''' Turns a field value into text for the insert: Nothing and DBNull give an empty string, and
    ''' anything else goes through CStr, which throws for values it cannot convert.
    ''' </summary>
    Private Shared Function TextOf(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Return CStr(value)
    End Function
    ''' <summary>
    ''' Deletes the AttendanceLogs rows dated FromDate through ToDate, both inclusive, for every
    ''' RecordStatus=1 employee of the listed companies. FilterExperession can narrow this further.
    ''' ObjCompanyIdList is placed inside IN ( ) as given, so it must already be an id list such as
    ''' "1,3". objError must not be Nothing, since only its Message is set. UnloadDB runs after the
    ''' Try whether or not the delete failed.
    ''' </summary>
    Public Shared Sub DeleteAttendanceLogByFilter(ByVal ObjCompanyIdList As String, ByVal FilterExperession As String, ByVal FromDate As DateTime, ByVal ToDate As DateTime, ByRef objError As ErrorObj)
        setupDB()

        Try
            Dim cmdExcute As New OleDbCommand

            Dim StrselectEmployeeId As String = ""
            StrselectEmployeeId = "select EmployeeId from Employees  where RecordStatus=1 and CompanyId In (" + ObjCompanyIdList + ")"
            If FilterExperession <> "" Then
                StrselectEmployeeId += " and " + FilterExperession
            End If
            ' The employee selection runs as a subquery inside the delete, and both dates become
            ' #yyyy-MM-dd# literals, so any time of day on the arguments is dropped.
            cmdExcute.CommandText = "Delete  from AttendanceLogs where  EmployeeId in (" + StrselectEmployeeId + ") and AttendanceDate >= #" & FromDate.ToString("yyyy-MM-dd") & "# and AttendanceDate <= #" & ToDate.ToString("yyyy-MM-dd") & "# "
            MyExecuteNonQuery(cmdExcute)
        Catch ex As Exception
            objError.Message = ex.Message
        End Try

        UnloadDB(False)
    End Sub

    ''' <summary>
    ''' Class-wide late count; both calculation methods below reset it to 0 at their start, so a
    ''' count never carries over from one employee's run into the next.
    ''' </summary>
    Private Shared ContinousLateCount As Integer = 0
    ''' <summary>
    ''' Computes one employee's attendance for each day from FromDate to ToDate and stages the
    ''' results in an in-memory AttendanceLogs table. It then writes them in one pass through
    ''' InsertInToAttendanceLogs, which also deletes the rows being replaced. Returns an empty
    ''' string on success, otherwise an error message. Duplicate cleanup runs only when
    ''' GlobalDataSet is Nothing, and at the end this employee's LogRecords rows are removed from
    ''' it.
    ''' </summary>
    Public Shared Function CalculateEmployeeAttendance(ByVal EmployeeId As Integer, ByVal FromDate As DateTime, ByVal ToDate As DateTime, ByRef GlobalDataSet As DataSet, ByVal FilterExpression As String, Optional Recalculate As Boolean = True, Optional ByVal RandomCheckPurpose As Boolean = False) As String
        Dim Message = ""
        ContinousLateCount = 0
        Dim dsAttendanceLogs As New DataSet
        GetAttendanceLogEmptyTable(dsAttendanceLogs)
        Dim AttDateTable As DataTable = dsAttendanceLogs.Tables(0)
        ' A primary key on EmployeeId and AttendanceDate makes a second staged row for the same
        ' employee and day raise a constraint error instead of being inserted twice.
        Dim keys(1) As DataColumn
        keys(0) = dsAttendanceLogs.Tables(0).Columns("EmployeeId")
        keys(1) = dsAttendanceLogs.Tables(0).Columns("AttendanceDate")
        AttDateTable.PrimaryKey = keys
        Try
            Dim EmployeeCode As String
            Dim CurrentDate As DateTime

            If GlobalDataSet Is Nothing Then

                Dim ObjDelError As New ErrorObj
                Dim FilterString As String = ""
                ' An empty FilterString plus the date range limits both cleanups to the requested
                ' days. ObjDelError is shared, and its message after both calls decides whether to
                ' stop early.
                DeleteDuplicateAttendanceLogs("AttendanceLogId > 0 " & CalculateAttendenceManagement.DatewiseFilterExpressionwithAttdate(FilterString, FromDate, ToDate), ObjDelError)
                DeleteDuplicateDeviceLogs("DeviceLogId > 0 " & CalculateAttendenceManagement.DatewiseFilterExpressionwithLogdate(FilterString, FromDate, ToDate), ObjDelError, FromDate, ToDate)
                If ObjDelError.Message <> "" Then
                    Return ObjDelError.Message
                End If

            End If
            LoadGlobalDataSet(GlobalDataSet, FromDate.ToString("yyyy-MM-dd"), ToDate.ToString("yyyy-MM-dd"), FilterExpression, FromDate, ToDate)


            Dim EmployeeDataSet As New DataSet
            LoadEmployeeDataSet(EmployeeId, GlobalDataSet, EmployeeDataSet, EmployeeCode)

            ' Set per day by CheckAttendanceLogExistsNew; the ids gathered from it form the list
            ' in objOleExcute.CommandText that InsertInToAttendanceLogs wraps into a delete.
            Dim ExistingAttendanceLogId As Integer = 0


            Dim objOleExcute As New OleDbCommand
            objOleExcute.CommandText = ""


            CurrentDate = FromDate
            While CurrentDate <= ToDate
                Dim CurrentDateText = CurrentDate.ToString("yyyy-MM-dd")

                ' Or, not OrElse, so the existence check runs on every day even when Recalculate
                ' is True; this matters because the check is what sets ExistingAttendanceLogId.
                ' With Recalculate False, only days without a stored log are computed.
                If CheckAttendanceLogExistsNew(CurrentDateText, EmployeeDataSet, ExistingAttendanceLogId) = False Or Recalculate Then


                    If Recalculate Then
                        ' An id of 0 means nothing is stored for that day. For example, existing
                        ' ids 12 and 15 build "12,15," here, and the trailing comma is trimmed
                        ' after the loop.
                        If ExistingAttendanceLogId <> 0 Then
                            objOleExcute.CommandText += ExistingAttendanceLogId & ","
                        End If
                    End If


                    Dim oAttendenceLogs As New AttendenceLogs()
                    oAttendenceLogs.EmployeeId = EmployeeId
                    oAttendenceLogs.AttendanceDate = CDate(CurrentDateText)
                    oAttendenceLogs.EmployeeCode = EmployeeCode

                    Dim dsLocalDataSet As New DataSet
                    ' The per-day order matters: LoadLocalDataSet gathers that day's data, then
                    ' IntialializeAttendanceLogs and ProcessAttendanceLogs fill oAttendenceLogs
                    ' from it. SaveAttendanceLogNew is then handed the staging table that the bulk
                    ' insert below reads.
                    LoadLocalDataSet(CurrentDateText, GlobalDataSet, EmployeeDataSet, dsLocalDataSet, EmployeeCode)
                    IntialializeAttendanceLogs(oAttendenceLogs, GlobalDataSet, dsLocalDataSet)
                    ProcessAttendanceLogs(oAttendenceLogs, GlobalDataSet, dsLocalDataSet)
                    SaveAttendanceLogNew(oAttendenceLogs, EmployeeDataSet, RandomCheckPurpose, dsAttendanceLogs)

                End If
                ' CurrentDate keeps FromDate's time of day, so the last day is included only when
                ' that time is not later than ToDate's.
                CurrentDate = DateAdd(DateInterval.Day, 1, CurrentDate)
            End While
            Dim objError As New ErrorObj


            objOleExcute.CommandText = objOleExcute.CommandText.TrimEnd(",")

            ' When no day produced a staged row, for instance Recalculate False with every day
            ' already stored, neither the delete nor any insert runs.
            If dsAttendanceLogs.Tables(0).Rows.Count > 0 Then
                InsertInToAttendanceLogs(dsAttendanceLogs, objError, objOleExcute, FromDate, ToDate, EmployeeDataSet)
                Message = objError.Message
            End If


            ' LogRecords rows are matched by comparing UserId with EmployeeCode as text; removing
            ' them shrinks the shared table for later calls that reuse GlobalDataSet.
            Dim EmployeesLogsRecords = GlobalDataSet.Tables("LogRecords").Select("UserId='" & EmployeeCode & "'")
            For i As Integer = 0 To EmployeesLogsRecords.Length - 1
                GlobalDataSet.Tables("LogRecords").Rows.Remove(EmployeesLogsRecords(i))
            Next
        Catch ex As Exception
            Message = ex.Message
        End Try
        Return Message
    End Function
    Public Shared DiffLoadEmployeedataset As Integer = 0


    ''' <summary>
    ''' Variant of the same day-by-day calculation in which each day is saved at once through
    ''' SaveAttendanceLog. No ids are collected for deletion, nothing is staged, and LogRecords rows
    ''' stay in GlobalDataSet. The return value and the cleanup when GlobalDataSet is Nothing match
    ''' CalculateEmployeeAttendance.
    ''' </summary>
    Public Shared Function CalculateEmployeeAttendanceOld(ByVal EmployeeId As Integer, ByVal FromDate As DateTime, ByVal ToDate As DateTime, ByRef GlobalDataSet As DataSet, ByVal FilterExpression As String, Optional Recalculate As Boolean = True, Optional ByVal RandomCheckPurpose As Boolean = False) As String
        Dim Message = ""
        ContinousLateCount = 0
        Try
            Dim EmployeeCode As String
            Dim CurrentDate As DateTime

            If GlobalDataSet Is Nothing Then

                Dim ObjDelError As New ErrorObj
                Dim FilterString As String = ""
                DeleteDuplicateAttendanceLogs("AttendanceLogId > 0 " & CalculateAttendenceManagement.DatewiseFilterExpressionwithAttdate(FilterString, FromDate, ToDate), ObjDelError)
                DeleteDuplicateDeviceLogs("DeviceLogId > 0 " & CalculateAttendenceManagement.DatewiseFilterExpressionwithLogdate(FilterString, FromDate, ToDate), ObjDelError, FromDate, ToDate)
                If ObjDelError.Message <> "" Then
                    Return ObjDelError.Message
                End If

            End If
            LoadGlobalDataSet(GlobalDataSet, FromDate.ToString("yyyy-MM-dd"), ToDate.ToString("yyyy-MM-dd"), FilterExpression, FromDate, ToDate)


            Dim EmployeeDataSet As New DataSet
            LoadEmployeeDataSet(EmployeeId, GlobalDataSet, EmployeeDataSet, EmployeeCode)

            CurrentDate = FromDate
            While CurrentDate <= ToDate
                Dim CurrentDateText = CurrentDate.ToString("yyyy-MM-dd")

                ' CheckAttendanceLogExists returns no id here; with Recalculate True every day is
                ' computed whatever it returns.
                If CheckAttendanceLogExists(CurrentDateText, EmployeeDataSet) = False Or Recalculate Then

                    Dim oAttendenceLogs As New AttendenceLogs()
                    oAttendenceLogs.EmployeeId = EmployeeId
                    oAttendenceLogs.AttendanceDate = CDate(CurrentDateText)
                    oAttendenceLogs.EmployeeCode = EmployeeCode

                    Dim dsLocalDataSet As New DataSet
                    LoadLocalDataSet(CurrentDateText, GlobalDataSet, EmployeeDataSet, dsLocalDataSet, EmployeeCode)
                    IntialializeAttendanceLogs(oAttendenceLogs, GlobalDataSet, dsLocalDataSet)
                    ProcessAttendanceLogs(oAttendenceLogs, GlobalDataSet, dsLocalDataSet)
                    SaveAttendanceLog(oAttendenceLogs, EmployeeDataSet, RandomCheckPurpose)

                End If
                CurrentDate = DateAdd(DateInterval.Day, 1, CurrentDate)
            End While

        Catch ex As Exception
            Message = ex.Message
        End Try
        Return Message
    End Function


End Class
