Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports eTimeTrackLiteLibrary.Data.Master
Imports eTimeTrackLiteLibrary.Data.Transaction
Imports eTimeTrackLiteLibrary.Data.Common
Imports System.Web.Mail
Imports eTimeTrackLiteLibrary.Utilities.EmailManager
Imports eTimeTrackLiteLibrary.Utilities.CommonFunctions
Imports eTimeTrackLiteLibrary.Manage.RuleEngine
Imports eTimeTrackLiteLibrary.Data.LogicalEntity

Partial Public Class CalculateAttendenceManagement
    Inherits DatabaseConnection
#Region "GetAttendence"
    ''' <summary>
    ''' Decides from the day's punch list whether an employee was absent, present or late for one
    ''' period, and returns "A", "P" or "Lt". The in time is the last log at or before
    ''' PeriodStartTime when that log is an "in". Otherwise it is the first "in" after the start and
    ''' no later than the end, and 1900-01-01 marks that none was found. Any in time gives "P", and
    ''' it gives "Lt" when the in time is after the start by more than the category's GraceTime
    ''' minutes. For example, with a 09:00 start and a grace of 10, an in at 09:15 gives "Lt", and
    ''' an in at 09:05 or 08:50 gives "P".
    ''' </summary>
    Private Shared Function GetPeriodStatus(ByVal objAttendenceLogs As AttendenceLogs, ByVal PeriodStartTime As Date, ByVal PeriodEndTime As Date, ByVal objCategory As Category) As String

        Dim InTime As Date
        Dim c As Integer
        Dim OutTime As Date
        Dim objLogsList As ArrayList
        Dim NoOfLogsInsideThePeriod As Integer = 0
        Dim retStr As String = "A" 'Initializing the status as Absent

        objLogsList = objAttendenceLogs.LogRecords
        c = 0

        InTime = "1900-01-01"
        OutTime = PeriodEndTime
        While c < objLogsList.Count
            ' The whole list is scanned, so the last qualifying log in list order wins. An "out"
            ' there clears any earlier "in".
            If Not CType(objLogsList.Item(c), logs).LogDate > PeriodStartTime Then ' period start time
                If CType(objLogsList.Item(c), logs).Direction = "in" Then
                    InTime = CType(objLogsList.Item(c), logs).LogDate
                Else
                    InTime = "1900-01-01"
                End If
            End If
            c = c + 1
        End While

        If InTime = "1900-01-01" Then
            ' This runs only when no "in" was carried over from before the start. It takes the
            ' first "in" strictly after the start and at or before the end.
            For c = 0 To (objLogsList.Count - 1)

                If (CType(objLogsList.Item(c), logs).LogDate > PeriodStartTime) And (CType(objLogsList.Item(c), logs).LogDate <= PeriodEndTime) And (CType(objLogsList.Item(c), logs).Direction = "in") Then
                    InTime = CType(objLogsList.Item(c), logs).LogDate
                    Exit For
                End If
            Next
        End If

        For c = 0 To (objLogsList.Count - 1)

            If (CType(objLogsList.Item(c), logs).LogDate > PeriodStartTime) And (CType(objLogsList.Item(c), logs).LogDate <= PeriodEndTime) And (CType(objLogsList.Item(c), logs).Direction = "out") Then
                OutTime = CType(objLogsList.Item(c), logs).LogDate
            End If
        Next

        If Not InTime = "1900-01-01" Then
            retStr = "P"
            ' An in time at or before the start is never late, however large the gap.
            If (InTime > PeriodStartTime) And Math.Abs(DateDiff(DateInterval.Minute, InTime, PeriodStartTime)) > objCategory.GraceTime Then
                retStr = "Lt"
            End If
        End If

        GetPeriodStatus = retStr

    End Function
#End Region

    ''' <summary>
    ''' Builds an overlap filter. A row matches when its FromDate or ToDate lies inside the range,
    ''' or when it spans the whole range. The date strings go in unchanged between # marks, so they
    ''' must be in a form the filter parser reads. An empty FilterExpression starts the filter, and
    ''' a non-empty one gets the clause joined with "and".
    ''' </summary>
    Public Shared Function DatewiseFilterExpressionwithFromDateAndTodate(ByVal FilterExpression As String, ByVal FromDate As String, ByVal ToDate As String) As String
        If FilterExpression = "" Then
            FilterExpression = "  ((FromDate >= #" & FromDate & "# and "
        Else
            FilterExpression = FilterExpression & " and ((FromDate >= #" & FromDate & "# and "
        End If
        FilterExpression = FilterExpression & " FromDate <= #" & ToDate & "#) or "
        FilterExpression = FilterExpression & " (ToDate >= #" & FromDate & "# and "
        FilterExpression = FilterExpression & " ToDate <= #" & ToDate & "# ) or "
        FilterExpression = FilterExpression & " (FromDate <= #" & FromDate & "# and "
        FilterExpression = FilterExpression & " ToDate >= #" & ToDate & "# ))"
        DatewiseFilterExpressionwithFromDateAndTodate = FilterExpression
    End Function

    ''' <summary>
    ''' This always prefixes " and ", so FilterExpression must already hold a condition. It covers
    ''' FromDate's day from 00:00 through ToDate's day at 23:59:59, and any time part of the
    ''' arguments is ignored.
    ''' </summary>
    Public Shared Function DatewiseFilterExpressionwithLogdate(ByVal FilterExpression As String, ByVal FromDate As DateTime, ByVal ToDate As DateTime) As String
        FilterExpression = FilterExpression & " and LogDate >= #" & FromDate.ToString("yyyy-MM-dd") & " 00:00# and "
        FilterExpression = FilterExpression & " LogDate <= #" & ToDate.ToString("yyyy-MM-dd") & " 23:59:59# "

        DatewiseFilterExpressionwithLogdate = FilterExpression
    End Function
    ''' <summary>
    ''' Builds the same whole-day clause as the LogDate version, on AttendanceDate, and likewise
    ''' needs a non-empty FilterExpression.
    ''' </summary>
    Public Shared Function DatewiseFilterExpressionwithAttdate(ByVal FilterExpression As String, ByVal FromDate As DateTime, ByVal ToDate As DateTime) As String
        FilterExpression = FilterExpression & " and AttendanceDate >= #" & FromDate.ToString("yyyy-MM-dd") & " 00:00# and "
        FilterExpression = FilterExpression & " AttendanceDate <= #" & ToDate.ToString("yyyy-MM-dd") & " 23:59:59# "

        DatewiseFilterExpressionwithAttdate = FilterExpression
    End Function
    ''' <summary>
    ''' Removes repeated punches that share UserId and LogDate, from DeviceLogs and from each
    ''' monthly table between FromDate's month and ToDate's month. Errors end up in
    ''' objError.Message, and Finally releases the connection even after Exit Sub.
    ''' </summary>
    Public Shared Sub DeleteDuplicateDeviceLogs(ByVal FilterExpression As String, ByVal objError As ErrorObj, ByVal FromDate As Date, ByVal ToDate As Date)
        Try
            Dim MonthYearstr As String
            setupDB()
            Dim KeepDeleting As Boolean = True
            Dim objOleDbDataReader As OleDbDataReader
            Dim objOLEDBCommand As OleDbCommand
            While (KeepDeleting = True)
                ' Each pass deletes one row, the lowest DeviceLogId, from every UserId and LogDate
                ' pair that has more than one filtered row. The Min covers all rows of that pair,
                ' not only the filtered ones. A group of three rows needs two passes to get down
                ' to one.
                objOLEDBCommand = New OleDbCommand("delete FROM DeviceLogs WHERE DeviceLogId   in (SELECT     Min(b.DeviceLogId) FROM   (SELECT     UserId, LogDate FROM(SELECT     COUNT(1) AS S, UserId, LogDate FROM          DeviceLogs where " & FilterExpression & "  GROUP BY UserId, LogDate  ) a WHERE      S <> 1) a LEFT OUTER JOIN DeviceLogs b ON a.UserId = b.UserId AND a.LogDate = b.LogDate GROUP BY b.UserId,b.LogDate)")
                objOleDbDataReader = MyExecuteReader(objOLEDBCommand)
                Dim Deleted As Integer = objOleDbDataReader.RecordsAffected
                Dim MonthDate As Date
                MonthDate = FromDate
                'Next the Query for Months Databases
                While MonthDate.Year < ToDate.Year OrElse (MonthDate.Year = ToDate.Year AndAlso MonthDate.Month <= ToDate.Month)
                    Dim LogMonth As Integer
                    Dim LogYear As Integer
                    Dim LogTableName As String
                    LogMonth = MonthDate.Month
                    LogYear = MonthDate.Year
                    MonthYearstr = LogMonth & "_" & LogYear
                    LogTableName = "DeviceLogs_" + MonthYearstr
                    ' A failing monthly delete, for example on a table that does not exist, is
                    ' ignored so the remaining months still run.
                    Try
                        objOLEDBCommand = New OleDbCommand("delete FROM " + LogTableName + " WHERE DeviceLogId   in (SELECT     Min(b.DeviceLogId) FROM   (SELECT     UserId, LogDate FROM(SELECT     COUNT(1) AS S, UserId, LogDate FROM          " + LogTableName + " where " & FilterExpression & "  GROUP BY UserId, LogDate  ) a WHERE      S <> 1) a LEFT OUTER JOIN " + LogTableName + " b ON a.UserId = b.UserId AND a.LogDate = b.LogDate GROUP BY b.UserId,b.LogDate)")
                        objOleDbDataReader = MyExecuteReader(objOLEDBCommand)
                        Deleted += objOleDbDataReader.RecordsAffected
                    Catch ex As Exception

                    End Try
                    MonthDate = MonthDate.AddMonths(1)
                End While
                ' Passes repeat until no table lost a row in the same pass.
                If (Deleted = 0) Then
                    KeepDeleting = False
                End If
            End While
            Exit Sub
        Catch ex As Exception
            ' Any failure ends the loop, and only the message is kept.
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same pass-until-nothing-is-deleted scheme on AttendanceLogs, keyed by EmployeeId
    ''' and AttendanceDate. Each pass removes the lowest AttendanceLogId of each duplicate group, so
    ''' a group of n rows takes n-1 passes.
    ''' </summary>
    Public Shared Sub DeleteDuplicateAttendanceLogs(ByVal FilterExpression As String, ByVal objError As ErrorObj)
        Try
            setupDB()
            Dim KeepDeleting As Boolean = True
            Dim objOleDbDataReader As OleDbDataReader
            Dim objOLEDBCommand As OleDbCommand
            While (KeepDeleting = True)
                objOLEDBCommand = New OleDbCommand("delete  FROM AttendanceLogs WHERE AttendanceLogId   in (SELECT     Min(b.AttendanceLogId) FROM   (SELECT     EmployeeId, AttendanceDate FROM(SELECT     COUNT(1) AS S, EmployeeId, AttendanceDate FROM          AttendanceLogs  where " & FilterExpression & " GROUP BY EmployeeId, AttendanceDate  ) a WHERE      S <> 1) a LEFT OUTER JOIN AttendanceLogs b ON a.EmployeeId = b.EmployeeId AND a.AttendanceDate = b.AttendanceDate GROUP BY b.EmployeeId,b.AttendanceDate)")
                objOleDbDataReader = MyExecuteReader(objOLEDBCommand)
                If (objOleDbDataReader.RecordsAffected = 0) Then
                    KeepDeleting = False
                End If
            End While
            Exit Sub
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub
End Class
