Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Collections
Imports eTimeTrackLiteLibrary.Data.Master
Imports System.Math
Imports eTimeTrackLiteLibrary.Data.Common
Imports eTimeTrackLiteLibrary.Utilities


''' <summary>
''' Stores and reads attendance punches kept in a main DeviceLogs table and in per-month tables
''' named DeviceLogs_&lt;month&gt;_&lt;year&gt;. Adding, updating and restoring a punch first checks
''' for another row with the same UserId and exact LogDate, then writes to the month table of the
''' punch's date, creating that table in the SQL dialect picked by DBTypeCode when needed. Reads
''' fill one DataTable from the main table, key it on (UserId, LogDate), and import rows from one or
''' more month tables only when GetDuplicateLogDetail finds no row with that key. Most methods open
''' the connection with SetupDB, release it with UnloadDB in Finally, and report failures through a
''' ByRef ErrorObj. UpdateManualEntryById is a delete followed by a call to AddManualEntry.
''' </summary>
Public Class ManualEntryManagement
    Inherits DatabaseConnection
    Private objError As New ErrorObj

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Inserts one punch per user id in EmployeeList, all at ManualEntryDate, into the month table
    ''' for that date. A user who already has a punch at that exact second in the main table or the
    ''' month table is skipped. Afterwards ManualEntryId is set from the month table's highest
    ''' DeviceLogId. Failures replace objError with a new ErrorObj holding the message.
    ''' </summary>
    Public Shared Sub AddManualEntry(ByVal objManualEntry As ManualEntry, ByRef objError As ErrorObj)
        Try
            SetupDB()
            ' Month and year are not zero-padded, so an entry on 5 March 2024 goes to
            ' DeviceLogs_3_2024. ValidateManualEntry, RestoreDeviceLogs and the read methods build
            ' the same name, so all of them must keep this pattern.
            Dim DevLogTb = "DeviceLogs_" + objManualEntry.ManualEntryDate.Month.ToString() + "_" + objManualEntry.ManualEntryDate.Year.ToString()
            Dim mycmd As OleDbCommand
            Dim i As Integer = 0
            Dim blnLog As Boolean
            ' Walks EmployeeList by index. An empty list inserts nothing but still runs the max-id
            ' query below.
            While objManualEntry.EmployeeList.Count <> i
                ' The main table is checked first, to the second (yyyy-MM-dd HH:mm:ss). Any match
                ' skips this user without touching the month table.
                mycmd = New OleDbCommand("Select 1 from DeviceLogs where UserId='" + CStr(objManualEntry.EmployeeList(i)) + "' and LogDate=#" + objManualEntry.ManualEntryDate.ToString("yyyy-MM-dd HH:mm:ss") + "#")
                Dim myDR As OleDbDataReader = MyExecuteReader(mycmd)

                If Not myDR.HasRows Then
                    ' Counts matching rows in the month table. If that table does not exist yet,
                    ' the query throws and control passes to the Catch below, which creates it.
                    mycmd = New OleDbCommand("Select count(1) from " & DevLogTb & " where UserId='" + CStr(objManualEntry.EmployeeList(i)) + "' and LogDate=#" + objManualEntry.ManualEntryDate.ToString("yyyy-MM-dd HH:mm:ss") + "#")
                    Try
                        ' The count comes back in blnLog. A nonzero count reads as True and marks
                        ' a duplicate; zero lets the insert run.
                        MyExecuteScalar(mycmd, blnLog)
                        If Not blnLog Then
                            ' DeviceId, LogDate and DownloadDate (the current time, to the minute)
                            ' are written into the SQL text. The five ? markers are UserId,
                            ' Direction, WorkCode, C2 and C3, in that column order.
                            ' AddPunchParameters with WithEntry True must add its values in the
                            ' same order, because OLE DB binds ? markers by position.
                            Dim mycmdi As OleDbCommand = New OleDbCommand("Insert into " & DevLogTb & "(DeviceId,LogDate,UserId,Direction,DownloadDate,WorkCode,C2,C3) values(" & (objManualEntry.DeviceId).ToString() & ",'" & objManualEntry.ManualEntryDate.ToString("yyyy-MM-dd HH:mm:ss") & "',?,?,'" & Now.ToString("yyyy-MM-dd HH:mm") & "',?,?,?)")
                            AddPunchParameters(mycmdi, objManualEntry.EmployeeList(i), objManualEntry, True)
                            MyExecuteNonQuery(mycmdi)
                        End If

                    Catch ex As Exception
                        ' Creates the month table in the dialect given by DBTypeCode. A code
                        ' matching no Case creates nothing and goes straight on to the insert in
                        ' Finally.
                        Try

                            Dim mycmda As New OleDbCommand
                            Dim strSQL As String = ""

                            Select Case DBTypeCode
                                ' This table has no auto-numbered column, so the trigger created
                                ' next supplies DeviceLogId.
                                Case "123" 'oracle
                                    strSQL = "CREATE TABLE " & DevLogTb & " (DeviceLogId NUMBER(10,0) NOT NULL ENABLE, " & _
                                        "DownloadDate  DATE, " & _
                                        "DeviceId NUMBER(10,0), " & _
                                        "UserId VARCHAR2(50) NOT NULL," & _
                                        "LogDate DATE," & _
                                        "Direction   VARCHAR2(100)," & _
                                        "AttDirection   VARCHAR2(255)," & _
                                        "C1   VARCHAR2(255)," & _
                                        "C2   VARCHAR2(255)," & _
                                        "C3   VARCHAR2(255)," & _
                                        "C4   VARCHAR2(255)," & _
                                        "C5   VARCHAR2(255)," & _
                                        "C6   VARCHAR2(255)," & _
                                        "C7   VARCHAR2(255)," & _
                                        "WorkCode VARCHAR2(100)," & _
                                        "Constraint " & DevLogTb & "_PK Primary Key (UserId, LogDate))"

                                    mycmda.CommandText = strSQL
                                    MyExecuteNonQuery(mycmda)

                                    ' Before each insert that leaves DeviceLogId null, the trigger
                                    ' sets it to the table's current maximum plus one, or to 1 in
                                    ' an empty table because NVL turns the null maximum into 0.
                                    ' Names are uppercased to match how Oracle stores unquoted
                                    ' identifiers.
                                    strSQL = "CREATE OR REPLACE TRIGGER TGR_" & DevLogTb.ToUpper & _
                                                " BEFORE insert on " & DevLogTb.ToUpper & " for each row " & _
                                                " WHEN (new.DeviceLogId IS NULL)" & _
                                                " begin" & _
                                                " SELECT (SELECT NVL(MAX(DeviceLogId),0)+1 " & _
                                                " FROM " & DevLogTb.ToUpper & ") INTO   :new.DeviceLogId" & _
                                            " FROM   dual;" & _
                                            " end;"
                                    mycmda.CommandText = strSQL
                                    MyExecuteNonQuery(mycmda)

                                    strSQL = "ALTER TRIGGER  TGR_" & DevLogTb.ToUpper & " ENABLE"
                                    mycmda.CommandText = strSQL
                                    MyExecuteNonQuery(mycmda)

                                ' DeviceLogId is an IDENTITY column, and the clustered primary key
                                ' is (UserId, LogDate). That is the same pair the duplicate checks
                                ' and the in-memory keys use.
                                Case "789"
                                    strSQL = "CREATE TABLE " & DevLogTb & " (DeviceLogId int IDENTITY(1,1) NOT NULL, " & _
                                                "DownloadDate  datetime NULL, " & _
                                                "DeviceId int NULL, " & _
                                                "UserId nvarchar(50) NOT NULL," & _
                                                "LogDate datetime NOT NULL," & _
                                                "Direction   nvarchar(100)," & _
                                                "AttDirection   nvarchar(255)," & _
                                                "C1   nvarchar(255)," & _
                                                "C2   nvarchar(255)," & _
                                                "C3   nvarchar(255)," & _
                                                "C4   nvarchar(255)," & _
                                                "C5   nvarchar(255)," & _
                                                "C6   nvarchar(255)," & _
                                                "C7   nvarchar(255)," & _
                                                "WorkCode nvarchar(100)," & _
                                                "CONSTRAINT [PK_" & DevLogTb & "_1] PRIMARY KEY CLUSTERED ([UserId] ASC,[LogDate] ASC)WITH (PAD_INDEX  = OFF, IGNORE_DUP_KEY = OFF) ON [PRIMARY])" & _
                                            " ON [PRIMARY] "

                                    mycmda.CommandText = strSQL
                                    MyExecuteNonQuery(mycmda)

                                ' DeviceLogId is AUTOINCREMENT with Text columns, again keyed on
                                ' (UserId, LogDate).
                                Case "319"
                                    strSQL = "CREATE TABLE " & DevLogTb & " (DeviceLogId AUTOINCREMENT Not Null, " & _
                                                "DownloadDate  Datetime, " & _
                                                "DeviceId Number, " & _
                                                "UserId Text(50) Not Null," & _
                                                "LogDate Datetime Not Null," & _
                                                "Direction   Text(100)," & _
                                                "AttDirection   Text(255)," & _
                                                "C1   Text(255)," & _
                                                "C2   Text(255)," & _
                                                "C3   Text(255)," & _
                                                "C4   Text(255)," & _
                                                "C5   Text(255)," & _
                                                "C6   Text(255)," & _
                                                "C7   Text(255)," & _
                                                "WorkCode Text(100)," & _
                                                "Constraint " & DevLogTb & "_PK Primary Key (UserId, LogDate))"

                                    mycmda.CommandText = strSQL
                                    MyExecuteNonQuery(mycmda)

                            End Select

                        Catch ex2 As Exception

                        Finally
                            ' Runs whether or not the create succeeded. If this insert also
                            ' throws, the exception leaves the loop for the outer Catch, and the
                            ' remaining employees in the list are not processed.
                            Dim mycmdi As OleDbCommand = New OleDbCommand
                            ' Same statement and parameter order as the insert in the Try above.
                            mycmdi = New OleDbCommand("Insert into " & DevLogTb & "(DeviceId,LogDate,UserId,Direction,DownloadDate,WorkCode,C2,C3) values(" & (objManualEntry.DeviceId).ToString() & ",'" & objManualEntry.ManualEntryDate.ToString("yyyy-MM-dd HH:mm:ss") & "',?,?,'" & Now.ToString("yyyy-MM-dd HH:mm") & "',?,?,?)")
                            AddPunchParameters(mycmdi, objManualEntry.EmployeeList(i), objManualEntry, True)
                            MyExecuteNonQuery(mycmdi)

                        End Try
                    End Try
                End If

                i += 1
            End While

            ' Only one id is kept, the largest in the month table. With several employees that is
            ' the id of whichever row has the highest DeviceLogId.
            Dim myCmdNew As OleDbCommand = New OleDbCommand("Select max(DeviceLogId) From " & DevLogTb & "")
            Dim myNewDr As OleDbDataReader = MyExecuteReader(myCmdNew)
            If myNewDr.Read Then
                objManualEntry.ManualEntryId = myNewDr(0)
            End If

        Catch ex As Exception
            objError = New ErrorObj
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Changes an entry by deleting its row and inserting a replacement through AddManualEntry. The
    ''' row therefore gets a new DeviceLogId, written back into ManualEntryId, and lands in the
    ''' month table of the current ManualEntryDate, even if the old row sat in another table.
    ''' </summary>
    Public Shared Sub UpdateManualEntryById(ByVal objManualEntry As ManualEntry, ByRef objError As ErrorObj)
        Try
            ' Looks for a row other than this DeviceLogId with the same UserId and LogDate. A
            ' clash stops the update before anything is deleted.
            If ValidateManualEntry(objManualEntry) = False Then
                objError = New ErrorObj
                objError.Message = "Duplicate entry"
                Exit Sub
            End If
            SetupDB()

            ' EntryTableName is the table the row was read from, either the main table or a month
            ' table.
            Dim mycmd1 As OleDbCommand = New OleDbCommand("Delete From " + objManualEntry.EntryTableName + " where DeviceLogId= " & objManualEntry.ManualEntryId & "")
            MyExecuteNonQuery(mycmd1)

            ' AddManualEntry inserts one row per EmployeeList item, so a one-item list holding
            ' EmpDeviceId gives exactly one replacement row.
            Dim EmployeeList As New ArrayList
            EmployeeList.Add(objManualEntry.EmpDeviceId)
            objManualEntry.EmployeeList = EmployeeList
            ' AddManualEntry opens and releases its own connection and writes its failures into
            ' objError. It runs after the delete, so if it fails, the old row stays deleted. This
            ' method's Finally then calls UnloadDB once more.
            AddManualEntry(objManualEntry, objError)

        Catch ex As Exception
            objError = New ErrorObj
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes one row by DeviceLogId from the named table, either the main table or a month table
    ''' name like those the read methods put in TableName. An id that matches nothing deletes
    ''' nothing and is not an error.
    ''' </summary>
    Public Shared Sub DeleteManualEntryById(ByVal ManualEntryId As Int32, ByRef objError As ErrorObj, ByVal EntryTableName As String)
        Try
            SetupDB()
            Dim mycmd1 As OleDbCommand = New OleDbCommand("Delete From " + EntryTableName + " where DeviceLogId= " & ManualEntryId & "")
            MyExecuteNonQuery(mycmd1)
        Catch ex As Exception
            objError = New ErrorObj
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub
    ''' <summary>
    ''' Appends one RecordList per device to the caller's list, in DeviceSName order, with Id from
    ''' DeviceId and Name from DeviceSName. The list is not cleared first, so a reused list keeps
    ''' its earlier items. objEmployeeList must already be an instance.
    ''' </summary>
    Public Shared Sub GetDeviceList(ByRef objEmployeeList As ArrayList, ByRef objError As ErrorObj)
        Try
            SetupDB()

            Dim mycmd As OleDbCommand = New OleDbCommand
            mycmd.CommandText = "select * from Devices order By DeviceSName"
            Dim myDR As OleDbDataReader = MyExecuteReader(mycmd)

            While myDR.Read
                Dim DeviceRec As New RecordList
                DeviceRec.Id = myDR("DeviceId")
                DeviceRec.Name = myDR("DeviceSName")
                objEmployeeList.Add(DeviceRec)

            End While

        Catch ex As Exception
            objError = New ErrorObj
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Same as GetDeviceList, but limited to the devices with DeviceId 1 or 2.
    ''' </summary>
    Public Shared Sub GetManualEntriersDeviceList(ByRef objEmployeeList As ArrayList, ByRef objError As ErrorObj)
        Try
            SetupDB()

            Dim mycmd As OleDbCommand = New OleDbCommand
            mycmd.CommandText = "select * from Devices where DeviceId in (1,2) order By DeviceSName"
            Dim myDR As OleDbDataReader = MyExecuteReader(mycmd)

            While myDR.Read
                Dim DeviceRec As New RecordList
                DeviceRec.Id = myDR("DeviceId")
                DeviceRec.Name = myDR("DeviceSName")
                objEmployeeList.Add(DeviceRec)

            End While

        Catch ex As Exception
            objError = New ErrorObj
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns every punch from FromDate 00:00 through ToDate 23:59:59, taken from the main table
    ''' and from each month table between the two dates. Rows are merged without repeating a
    ''' (UserId, LogDate) pair and sorted newest first. Both strings are placed inside # date
    ''' literals and also passed through CDate, so both must parse as dates.
    ''' </summary>
    Public Shared Sub GetDeviceLogEntryDetailsByFromAndTodate(ByRef objdataview As DataView, ByVal FromDate As String, ByVal ToDate As String, ByRef objError As ErrorObj)
        Try
            SetupDB()

            Dim mycmd As OleDbCommand = New OleDbCommand
            ' The main table is read first, so its rows are kept over month-table rows with the
            ' same key.
            mycmd.CommandText = "select * from  devicelogs where Logdate>=#" + FromDate + " 00:00# and Logdate<=#" + ToDate + " 23:59:59# order by Logdate"

            Dim ds As New DataSet
            MyFill(mycmd, ds)
            ' The (UserId, LogDate) key is what lets GetDuplicateLogDetail find existing rows with
            ' Rows.Find.
            ds.Tables(0).PrimaryKey = New DataColumn() {ds.Tables(0).Columns("UserId"), ds.Tables(0).Columns("LogDate")}
            Dim dt_RecLogs As DataTable
            Dim intMonth, intYear As Integer
            Dim strTableName As String
            Dim dt_CurrentDate As DateTime = FromDate
            Dim n As Integer
            ' Months are compared as Year*12+Month, so the day is ignored. For example, FromDate
            ' 2024-11-15 and ToDate 2025-01-10 run from 24299 up to 24301, reading
            ' DeviceLogs_11_2024, DeviceLogs_12_2024 and DeviceLogs_1_2025.
            While (dt_CurrentDate.Year * 12 + dt_CurrentDate.Month) <= (CDate(ToDate).Year * 12 + CDate(ToDate).Month)
                dt_RecLogs = New DataTable()
                intMonth = dt_CurrentDate.Month
                intYear = dt_CurrentDate.Year
                strTableName = intMonth & "_" & intYear

                strTableName = "DeviceLogs_" & strTableName
                ' Each month table is filtered by the full FromDate to ToDate range, so the first
                ' and last months add only days inside the range.
                mycmd.CommandText = "select * from  " & strTableName & " where Logdate>=#" + FromDate + " 00:00# and Logdate<=#" + ToDate + " 23:59:59# order by Logdate"

                ' While Tables(0) is still empty, the month result is filled through MyFill and
                ' keyed again. Otherwise it is read into a separate table and merged. A month that
                ' fails to read, for instance one with no table, leaves the result unchanged and
                ' the loop goes on.
                If ds.Tables(0).Rows.Count <= 0 Then
                    Try
                        MyFill(mycmd, ds)
                        ds.Tables(0).PrimaryKey = New DataColumn() {ds.Tables(0).Columns("UserId"), ds.Tables(0).Columns("LogDate")}
                    Catch ex As Exception

                    End Try
                Else
                    Try
                        MyTableFill(mycmd, dt_RecLogs)
                        Dim objdv As DataView = dt_RecLogs.DefaultView
                        For n = 0 To objdv.Count - 1
                            ' Imports only rows whose (UserId, LogDate) is not already present, so
                            ' a punch that is in both the main table and a month table appears
                            ' once.
                            Dim dr As DataRow = GetDuplicateLogDetail(objdv(n)("LogDate"), ds.Tables(0), objdv(n)("UserId"))
                            If dr Is Nothing Then
                                ds.Tables(0).ImportRow(objdv(n).Row)
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                End If

                ' AddMonths clamps the day: starting on 31 January 2024 gives 29 February, then 29
                ' March. Because the loop compares only year and month, no month is skipped.
                dt_CurrentDate = dt_CurrentDate.AddMonths(1)
            End While

            objdataview = ds.Tables(0).DefaultView
            ' Sorting the view is needed because merged month rows are appended after the main
            ' rows, outside the SQL order.
            objdataview.Sort = "LogDate Desc"

        Catch ex As Exception
            objError = New ErrorObj
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads one entry by ManualEntryId from EntryTableName into the same object. When no row
    ''' matches, the object keeps its previous values.
    ''' </summary>
    Public Shared Sub GetManualEntryDetailsById(ByRef objManualEntry As ManualEntry, ByRef objError As ErrorObj)
        Try
            SetupDB()

            Dim mycmd As OleDbCommand = New OleDbCommand
            mycmd.CommandText = "select * from  ( " + vw_DeviceLogList + " )  a  where DeviceLogId= " & objManualEntry.ManualEntryId & ""
            ' vw_DeviceLogList is written against the main table. Replacing every DeviceLogs with
            ' EntryTableName makes the same query read a month table, and when EntryTableName is
            ' DeviceLogs the text is unchanged.
            mycmd.CommandText = mycmd.CommandText.Replace("DeviceLogs", objManualEntry.EntryTableName)
            Dim myDR As OleDbDataReader = MyExecuteReader(mycmd)

            If myDR.Read Then
                objManualEntry.EmployeeName = myDR("EmployeeName")
                objManualEntry.EmployeeId = myDR("EmployeeId")
                objManualEntry.ManualEntryDate = myDR("LogDate")
                objManualEntry.DeviceId = myDR("DeviceId")
                objManualEntry.Direction = myDR("Direction")
                objManualEntry.UserId = myDR("UserId")
                objManualEntry.WorkCode = myDR("WorkCode")
                ' C2 and C3 hold who entered the punch and its status, the columns AddManualEntry
                ' writes from EntryBy and EntryStatus.
                objManualEntry.EntryBy = myDR("C2")
                objManualEntry.EntryStatus = myDR("C3")
            End If

        Catch ex As Exception
            objError = New ErrorObj
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub


    ''' <summary>
    ''' Reads one month's punches from DeviceLogs_&lt;strMonth&gt;_&lt;strYear&gt; only, through
    ''' vw_DeviceLogList1, filtered by company and FilterExperession and sorted newest first. Each
    ''' row gets a TableName column with that month table's name.
    ''' </summary>
    Public Shared Sub GetEmployeeLogDetailsWithFilterExperession(ByRef objdataview As DataView, ByVal CompanyIdList As String, ByVal FilterExperession As String, ByRef objError As ErrorObj, ByVal strMonth As String, ByVal strYear As String)

        Dim DeviceTable As String = "DeviceLogs_" & strMonth & "_" & strYear
        Dim dt_FromDate As Date
        Dim dt_Todate As Date
        ' The date is built as year-month-1, so strYear 2024 and strMonth 3 give 2024-3-1. This
        ' runs before the Try, so values CDate cannot parse raise to the caller instead of
        ' reaching objError.
        dt_FromDate = CDate(strYear + "-" + strMonth + "-1")
        dt_Todate = CommonFunctions.LastDayOfMonth(dt_FromDate)


        Try
            SetupDB()
            Dim mycmd As OleDbCommand
            Dim strSQL As String

            Dim strSqlLogDetails As String = vw_DeviceLogList1.Replace("DeviceLogs", DeviceTable)


            ' CompanyIdList goes inside IN ( ) and FilterExperession goes after AND, both as raw
            ' SQL. The first must be a comma-separated list and the second a complete condition;
            ' an empty FilterExperession produces invalid SQL.
            strSQL = "select a.*,'" & DeviceTable & "' as TableName  from  ( " + strSqlLogDetails + " )  a  where CompanyId in (" + CompanyIdList + " ) and " + FilterExperession + "  order by Logdate desc"

            mycmd = New OleDbCommand
            mycmd.CommandText = strSQL

            Dim ds As New DataSet
            MyFill(mycmd, ds)

            objdataview = ds.Tables(0).DefaultView
            objdataview.Sort = "LogDate Desc"

        Catch ex As Exception
            ' This Catch writes into the caller's objError without creating one, so the caller
            ' must pass an instance.
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub


    ''' <summary>
    ''' Returns one month's punches, first from the main table within the month's date range, tagged
    ''' TableName 'DeviceLogs'. It then adds rows from the month table, tagged with its name, only
    ''' where the (UserId, LogDate) pair is not already present. Results are sorted newest first.
    ''' </summary>
    Public Shared Sub GetESSEmployeeLogDetailsWithFilterExperession(ByRef objdataview As DataView, ByVal CompanyIdList As String, ByVal FilterExperession As String, ByRef objError As ErrorObj, ByVal strMonth As String, ByVal strYear As String)
        Dim DeviceTable As String = "DeviceLogs_" & strMonth & "_" & strYear
        Dim dt_FromDate As Date
        Dim dt_Todate As Date
        dt_FromDate = CDate(strYear + "-" + strMonth + "-1")
        dt_Todate = CommonFunctions.LastDayOfMonth(dt_FromDate)

        Try
            SetupDB()
            Dim mycmd As OleDbCommand
            Dim strSQL As String

            Dim strSqlLogDetails As String = vw_DeviceLogList.Replace("DeviceLogs", DeviceTable)


            ' The main table is limited to dt_FromDate 00:00 through dt_Todate 23:59:59. The month
            ' table below needs no date bound, since every insert in this class chooses the month
            ' table from the punch's own date.
            strSQL = "select a.*,'DeviceLogs' as TableName from  ( " + vw_DeviceLogList + " )  a  where  CompanyId in (" + CompanyIdList + " ) and " + FilterExperession + " and LogDate >= #" & dt_FromDate.ToString("yyyy-MM-dd") & " 00:00# and LogDate <= #" & dt_Todate.ToString("yyyy-MM-dd") & " 23:59:59#  order by Logdate desc"

            mycmd = New OleDbCommand
            mycmd.CommandText = strSQL

            Dim ds As New DataSet
            MyFill(mycmd, ds)

            ' Keys the main rows so month rows can be checked against them.
            ds.Tables(0).PrimaryKey = New DataColumn() {ds.Tables(0).Columns("UserId"), ds.Tables(0).Columns("LogDate")}

            strSQL = "select a.*,'" & DeviceTable & "' as TableName  from  ( " + strSqlLogDetails + " )  a  where CompanyId in (" + CompanyIdList + " ) and " + FilterExperession + "  order by Logdate desc"
            mycmd.CommandText = strSQL

            ' If the main table gave no rows, the month rows are loaded straight into Tables(0).
            ' Otherwise they are merged. A failure reading the month table, such as when it does
            ' not exist, leaves only the main rows.
            If ds.Tables(0).Rows.Count <= 0 Then
                Try
                    MyTableFill(mycmd, ds.Tables(0))
                Catch ex As Exception

                End Try
            Else
                Try
                    Dim dtDeviceLog As DataTable = New DataTable
                    MyTableFill(mycmd, dtDeviceLog)

                    Dim objdv As DataView = dtDeviceLog.DefaultView
                    For i As Integer = 0 To objdv.Count - 1

                        Dim dr As DataRow = GetDuplicateLogDetail(objdv(i)("LogDate"), ds.Tables(0), objdv(i)("UserId"))

                        If dr Is Nothing Then
                            ds.Tables(0).ImportRow(objdv(i).Row)
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If

            objdataview = ds.Tables(0).DefaultView
            objdataview.Sort = "LogDate Desc"

        Catch ex As Exception
            ' As in GetEmployeeLogDetailsWithFilterExperession, objError must be passed in as an
            ' instance.
            objError.Message = ex.Message

        Finally
            UnloadDB(False)
        End Try
    End Sub


    ''' <summary>
    ''' Finds a row by the table's primary key, with values in key order: UserId, then LogDate, as
    ''' the callers set it. The table must have a primary key or Rows.Find throws. Returns Nothing
    ''' when no row matches.
    ''' </summary>
    Public Shared Function GetDuplicateLogDetail(ByVal LogDate As String, ByVal dt_Logs As DataTable, ByVal UserId As String) As DataRow
        Return dt_Logs.Rows.Find(New Object() {UserId, LogDate})
    End Function

    ''' <summary>
    ''' Returns False when a row with a different DeviceLogId has the same UserId and exact LogDate.
    ''' With EntryTableName set, only that table is checked; without it, the main table and then the
    ''' month table of ManualEntryDate are checked. Other exceptions are rethrown, and
    ''' UnloadDB(False) runs on every path.
    ''' </summary>
    Private Shared Function ValidateManualEntry(ByVal objManualEntry As ManualEntry) As Boolean
        Try
            Dim IsValid As Boolean = True
            If Not String.IsNullOrEmpty(objManualEntry.EntryTableName) Then
                ' Excluding the entry's own DeviceLogId lets an unchanged entry pass when it is
                ' saved again.
                Dim mycmdV As OleDbCommand = New OleDbCommand("Select 1 from " & objManualEntry.EntryTableName & "  where  DeviceLogId <>" & objManualEntry.ManualEntryId & " and UserId='" + objManualEntry.UserId + "' and LogDate=#" + objManualEntry.ManualEntryDate.ToString("yyyy-MM-dd HH:mm:ss") + "#")
                Dim myDRV As OleDbDataReader = MyExecuteReader(mycmdV)

                If myDRV.HasRows Then
                    IsValid = False
                End If

                myDRV.Close()
            Else
                ' Same month table name pattern as AddManualEntry, so the check looks where the
                ' insert will write.
                Dim DevLogTb As String = "DeviceLogs_" + objManualEntry.ManualEntryDate.Month.ToString() + "_" + objManualEntry.ManualEntryDate.Year.ToString()
                Dim myCmdj As OleDbCommand = New OleDbCommand("Select 1 from DeviceLogs  where  DeviceLogId <>" & objManualEntry.ManualEntryId & " and UserId='" + objManualEntry.UserId + "' and LogDate=#" + objManualEntry.ManualEntryDate.ToString("yyyy-MM-dd HH:mm:ss") + "#")
                Dim myDRj As OleDbDataReader = MyExecuteReader(myCmdj)

                If myDRj.HasRows Then
                    IsValid = False
                Else
                    Dim b_Val As Boolean
                    ' A failing count, such as when the month table does not exist yet, is
                    ' ignored, and the entry is treated as valid.
                    Try
                        Dim mycmd As OleDbCommand = New OleDbCommand("Select count(1) from " & DevLogTb & "  where  DeviceLogId <>" & objManualEntry.ManualEntryId & " and UserId='" + objManualEntry.UserId + "' and LogDate=#" + objManualEntry.ManualEntryDate.ToString("yyyy-MM-dd HH:mm:ss") + "#")
                        MyExecuteScalar(mycmd, b_Val)
                        If b_Val Then
                            IsValid = False
                        End If

                    Catch ex As Exception

                    End Try
                End If
            End If

            Return IsValid
        Catch ex As Exception
            Throw
        Finally
            UnloadDB(False)
        End Try
    End Function

    ''' <summary>Binds the ? markers of a punch insert in their order: the user id, direction and work
    ''' code, then, for an entry that records them, who entered it and its status.</summary>
    Private Shared Sub AddPunchParameters(ByVal mycmd As OleDbCommand, ByVal UserId As Object, ByVal objManualEntry As ManualEntry, ByVal WithEntry As Boolean)
        ' Appending "" turns Nothing into an empty string, so no parameter is bound with a null
        ' value.
        mycmd.Parameters.AddWithValue("?", CStr(UserId) & "")
        mycmd.Parameters.AddWithValue("?", objManualEntry.Direction & "")
        mycmd.Parameters.AddWithValue("?", objManualEntry.WorkCode & "")
        If WithEntry Then
            mycmd.Parameters.AddWithValue("?", objManualEntry.EntryBy & "")
            mycmd.Parameters.AddWithValue("?", objManualEntry.EntryStatus & "")
        End If
    End Sub

    ''' <summary>
    ''' Writes one punch for UserId into the month table of ManualEntryDate, leaving C2 and C3
    ''' unset, unlike AddManualEntry. A duplicate found by ValidateManualEntry ends the call
    ''' silently, with objError left untouched.
    ''' </summary>
    Public Shared Sub RestoreDeviceLogs(ByVal objManualEntry As ManualEntry, ByRef objError As ErrorObj)
        Try
            If ValidateManualEntry(objManualEntry) = False Then
                Exit Sub
            End If
            SetupDB()
            Dim mycmd As OleDbCommand
            mycmd = New OleDbCommand
            Dim DevLogTb As String = "DeviceLogs_" + objManualEntry.ManualEntryDate.Month.ToString() + "_" + objManualEntry.ManualEntryDate.Year.ToString()

            Try

                ' Here the insert is tried first, and the table is created only if it fails. The
                ' three ? markers are UserId, Direction and WorkCode, matching AddPunchParameters
                ' with WithEntry False.
                mycmd = New OleDbCommand("Insert into " + DevLogTb + " (DeviceId,LogDate,UserId,Direction,DownloadDate,WorkCode) values(" + (objManualEntry.DeviceId).ToString() + ",'" + objManualEntry.ManualEntryDate.ToString("yyyy-MM-dd HH:mm:ss") + "',?,?,'" + Now.ToString("yyyy-MM-dd HH:mm") + "',?)")
                AddPunchParameters(mycmd, objManualEntry.UserId, objManualEntry, False)

                MyExecuteNonQuery(mycmd)

            Catch ex As Exception
                ' Any insert failure leads here, not only a missing table. When the table already
                ' exists, CREATE TABLE fails as well, that error is ignored, and the insert in
                ' Finally is tried again, so its error reaches objError.
                Try

                    Dim mycmda As New OleDbCommand
                    Dim strSQL As String = ""

                    Select Case DBTypeCode
                        ' Same DDL and id trigger as in AddManualEntry. The two copies must stay
                        ' identical so that every month table has one layout.
                        Case "123" 'oracle
                            strSQL = "CREATE TABLE " & DevLogTb & " (DeviceLogId NUMBER(10,0) NOT NULL ENABLE, " & _
                                "DownloadDate  DATE, " & _
                                "DeviceId NUMBER(10,0), " & _
                                "UserId VARCHAR2(50) NOT NULL," & _
                                "LogDate DATE," & _
                                "Direction   VARCHAR2(100)," & _
                                "AttDirection   VARCHAR2(255)," & _
                                "C1   VARCHAR2(255)," & _
                                "C2   VARCHAR2(255)," & _
                                "C3   VARCHAR2(255)," & _
                                "C4   VARCHAR2(255)," & _
                                "C5   VARCHAR2(255)," & _
                                "C6   VARCHAR2(255)," & _
                                "C7   VARCHAR2(255)," & _
                                "WorkCode VARCHAR2(100)," & _
                                "Constraint " & DevLogTb & "_PK Primary Key (UserId, LogDate))"

                            mycmda.CommandText = strSQL
                            MyExecuteNonQuery(mycmda)

                            strSQL = "CREATE OR REPLACE TRIGGER TGR_" & DevLogTb.ToUpper & _
                                        " BEFORE insert on " & DevLogTb.ToUpper & " for each row " & _
                                        " WHEN (new.DeviceLogId IS NULL)" & _
                                        " begin" & _
                                        " SELECT (SELECT NVL(MAX(DeviceLogId),0)+1 " & _
                                        " FROM " & DevLogTb.ToUpper & ") INTO   :new.DeviceLogId" & _
                                    " FROM   dual;" & _
                                    " end;"
                            mycmda.CommandText = strSQL
                            MyExecuteNonQuery(mycmda)

                            strSQL = "ALTER TRIGGER  TGR_" & DevLogTb.ToUpper & " ENABLE"
                            mycmda.CommandText = strSQL
                            MyExecuteNonQuery(mycmda)

                        Case "789"
                            strSQL = "CREATE TABLE " & DevLogTb & " (DeviceLogId int IDENTITY(1,1) NOT NULL, " & _
                                        "DownloadDate  datetime NULL, " & _
                                        "DeviceId int NULL, " & _
                                        "UserId nvarchar(50) NOT NULL," & _
                                        "LogDate datetime NOT NULL," & _
                                        "Direction   nvarchar(100)," & _
                                        "AttDirection   nvarchar(255)," & _
                                        "C1   nvarchar(255)," & _
                                        "C2   nvarchar(255)," & _
                                        "C3   nvarchar(255)," & _
                                        "C4   nvarchar(255)," & _
                                        "C5   nvarchar(255)," & _
                                        "C6   nvarchar(255)," & _
                                        "C7   nvarchar(255)," & _
                                        "WorkCode nvarchar(100)," & _
                                        "CONSTRAINT [PK_" & DevLogTb & "_1] PRIMARY KEY CLUSTERED ([UserId] ASC,[LogDate] ASC)WITH (PAD_INDEX  = OFF, IGNORE_DUP_KEY = OFF) ON [PRIMARY])" & _
                                    " ON [PRIMARY] "

                            mycmda.CommandText = strSQL
                            MyExecuteNonQuery(mycmda)

                        Case "319"
                            strSQL = "CREATE TABLE " & DevLogTb & " (DeviceLogId AUTOINCREMENT Not Null, " & _
                                        "DownloadDate  Datetime, " & _
                                        "DeviceId Number, " & _
                                        "UserId Text(50) Not Null," & _
                                        "LogDate Datetime Not Null," & _
                                        "Direction   Text(100)," & _
                                        "AttDirection   Text(255)," & _
                                        "C1   Text(255)," & _
                                        "C2   Text(255)," & _
                                        "C3   Text(255)," & _
                                        "C4   Text(255)," & _
                                        "C5   Text(255)," & _
                                        "C6   Text(255)," & _
                                        "C7   Text(255)," & _
                                        "WorkCode Text(100)," & _
                                        "Constraint " & DevLogTb & "_PK Primary Key (UserId, LogDate))"

                            mycmda.CommandText = strSQL
                            MyExecuteNonQuery(mycmda)

                    End Select
                Catch ex2 As Exception

                Finally
                    ' Retries the insert after the create attempt. An exception here leaves
                    ' through the outer Catch into objError.
                    mycmd = New OleDbCommand("Insert into " + DevLogTb + " (DeviceId,LogDate,UserId,Direction,DownloadDate,WorkCode) values(" + (objManualEntry.DeviceId).ToString() + ",'" + objManualEntry.ManualEntryDate.ToString("yyyy-MM-dd HH:mm:ss") + "',?,?,'" + Now.ToString("yyyy-MM-dd HH:mm") + "',?)")
                    AddPunchParameters(mycmd, objManualEntry.UserId, objManualEntry, False)
                    MyExecuteNonQuery(mycmd)
                End Try
            End Try

        Catch ex As Exception
            objError = New ErrorObj
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an export view: vw_DeviceLogList over the main table, then over each month table from
    ''' FromDate's month to ToDate's month, merged on (UserId, LogDate). Rows are sorted by LogDate,
    ''' then StringCode, then NumericCode. FromDate and ToDate only choose which month tables are
    ''' read; rows are limited by CompanyIdList and FilterExperession alone.
    ''' </summary>
    Public Shared Sub GetEmployeeLogsForCustomExport(ByRef objdataview As DataView, ByVal CompanyIdList As String, ByVal FilterExperession As String, ByRef objError As ErrorObj, ByVal FromDate As String, ByVal ToDate As String)
        Try
            SetupDB()

            Dim mycmd As OleDbCommand = New OleDbCommand
            mycmd.CommandText = "select * from  ( " + vw_DeviceLogList + " )  a  where CompanyId in (" + CompanyIdList + " ) and " + FilterExperession + " order by Logdate asc,StringCode,NumericCode"

            Dim ds As New DataSet
            MyFill(mycmd, ds)
            ds.Tables(0).PrimaryKey = New DataColumn() {ds.Tables(0).Columns("UserId"), ds.Tables(0).Columns("LogDate")}

            Dim vw_Logs As String
            Dim dt_RecLogs As DataTable
            Dim intMonth, intYear As Integer
            Dim strTableName As String
            Dim dt_CurrentDate As DateTime = FromDate
            Dim n As Integer
            While (dt_CurrentDate.Year * 12 + dt_CurrentDate.Month) <= (CDate(ToDate).Year * 12 + CDate(ToDate).Month)
                ' vw_Logs is reset from vw_DeviceLogList each month. Reusing the replaced text
                ' would turn DeviceLogs_11_2024 into DeviceLogs_12_2024_11_2024 on the next pass,
                ' because that name itself contains DeviceLogs.
                vw_Logs = vw_DeviceLogList
                dt_RecLogs = New DataTable()
                intMonth = dt_CurrentDate.Month
                intYear = dt_CurrentDate.Year
                strTableName = intMonth & "_" & intYear

                strTableName = "DeviceLogs_" & strTableName
                vw_Logs = vw_Logs.Replace("DeviceLogs", strTableName)
                mycmd.CommandText = "select * from  ( " + vw_Logs + " )  a  where CompanyId in (" + CompanyIdList + " ) and " + FilterExperession + " order by Logdate asc,StringCode,NumericCode"

                ' An empty result takes the month rows directly; otherwise only rows with a new
                ' (UserId, LogDate) are imported. A month whose read fails is skipped.
                If ds.Tables(0).Rows.Count <= 0 Then
                    Try
                        MyFill(mycmd, ds)
                        ds.Tables(0).PrimaryKey = New DataColumn() {ds.Tables(0).Columns("UserId"), ds.Tables(0).Columns("LogDate")}
                    Catch ex As Exception

                    End Try
                Else
                    Try
                        MyTableFill(mycmd, dt_RecLogs)
                        Dim objdv As DataView = dt_RecLogs.DefaultView
                        For n = 0 To objdv.Count - 1
                            Dim dr As DataRow = GetDuplicateLogDetail(objdv(n)("LogDate"), ds.Tables(0), objdv(n)("UserId"))
                            If dr Is Nothing Then
                                ds.Tables(0).ImportRow(objdv(n).Row)
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                End If

                dt_CurrentDate = dt_CurrentDate.AddMonths(1)
            End While

            objdataview = ds.Tables(0).DefaultView
            ' Re-sorts because imported month rows sit after the main rows, outside the SQL order.
            objdataview.Sort = " Logdate Asc,StringCode Asc,NumericCode Asc"

        Catch ex As Exception
            ' objError must be an instance here too.
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same result as GetESSEmployeeLogDetailsWithFilterExperession. It returns the
    ''' month's main-table rows tagged 'DeviceLogs', then month-table rows not already present,
    ''' tagged with the month table's name, newest first.
    ''' </summary>
    Public Shared Sub GetManualLogDetailsWithFilterExperession(ByRef objdataview As DataView, ByVal CompanyIdList As String, ByVal FilterExperession As String, ByRef objError As ErrorObj, ByVal strMonth As String, ByVal strYear As String)

        Dim DeviceTable As String = "DeviceLogs_" & strMonth & "_" & strYear
        Dim dt_FromDate As Date
        Dim dt_Todate As Date
        dt_FromDate = CDate(strYear + "-" + strMonth + "-1")
        dt_Todate = CommonFunctions.LastDayOfMonth(dt_FromDate)


        Try
            SetupDB()

            Dim strSqlLogDetails As String = vw_DeviceLogList.Replace("DeviceLogs", DeviceTable)

            Dim strSQL As String = "select a.*,'DeviceLogs' as TableName from  ( " + vw_DeviceLogList + " )  a  where  CompanyId in (" + CompanyIdList + " ) and " + FilterExperession + " and LogDate >= #" & dt_FromDate.ToString("yyyy-MM-dd") & " 00:00# and LogDate <= #" & dt_Todate.ToString("yyyy-MM-dd") & " 23:59:59#  order by Logdate desc"

            Dim mycmd As New OleDbCommand
            mycmd.CommandText = strSQL

            Dim ds As New DataSet
            MyFill(mycmd, ds)

            ds.Tables(0).PrimaryKey = New DataColumn() {ds.Tables(0).Columns("UserId"), ds.Tables(0).Columns("LogDate")}

            ' TableName records where each row lives, a table name of the kind
            ' GetManualEntryDetailsById, UpdateManualEntryById and DeleteManualEntryById take to
            ' find that row again.
            strSQL = "select a.*,'" & DeviceTable & "' as TableName  from  ( " + strSqlLogDetails + " )  a  where CompanyId in (" + CompanyIdList + " ) and " + FilterExperession + "  order by Logdate desc"

            mycmd.CommandText = strSQL
            ' An empty main result takes the month rows directly; otherwise only month rows with a
            ' new (UserId, LogDate) are imported. If the month table cannot be read, only the main
            ' rows remain.
            If ds.Tables(0).Rows.Count <= 0 Then
                Try
                    MyTableFill(mycmd, ds.Tables(0))
                Catch ex As Exception

                End Try
            Else
                Try

                    Dim dtDeviceLog As New DataTable()
                    MyTableFill(mycmd, dtDeviceLog)
                    Dim objdv As DataView = dtDeviceLog.DefaultView
                    For i As Integer = 0 To objdv.Count - 1

                        Dim dr As DataRow = GetDuplicateLogDetail(objdv(i)("LogDate"), ds.Tables(0), objdv(i)("UserId"))
                        If dr Is Nothing Then
                            ds.Tables(0).ImportRow(objdv(i).Row)
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If


            objdataview = ds.Tables(0).DefaultView
            objdataview.Sort = "LogDate Desc"

        Catch ex As Exception
            ' objError must be an instance here as well.
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

End Class
