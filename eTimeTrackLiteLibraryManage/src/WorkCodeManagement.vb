Imports eTimeTrackLiteLibrary.Data
Imports System.Data.OleDb
''' <summary>
''' Every Shared method here calls setupDB before its query and UnloadDB(False) in a Finally block.
''' Failures are reported by setting objError.Message rather than by raising an exception, so
''' callers check that message after each call.
''' </summary>
Public Class WorkCodeManagement
    Inherits DatabaseConnection

#Region "Work Code Management"
    ''' <summary>
    ''' Inserts only when ValidateWorkCode returns an empty string, meaning the code is non-blank
    ''' and not already stored. All three values are trimmed before binding.
    ''' </summary>
    Public Shared Sub AddWorkCode(ByRef objWorkCode As Data.Master.WorkCode, ByRef objError As Data.Common.ErrorObj)
        objError.Message = ValidateWorkCode(objWorkCode)
        ' The validation message, such as a blank code, an existing code or a query error, stays
        ' in objError and nothing is inserted.
        If objError.Message <> "" Then Exit Sub
        Try
            setupDB()
            ' OLE DB binds ? placeholders by position, so the AddWithValue calls must follow the
            ' column order of the insert.
            Dim ObjCommand As OleDbCommand = _
               New OleDbCommand("Insert into WorkCodes(WorkCode,WorkCodeName,Description) " & _
               "values(?,?,?)")
            ObjCommand.Parameters.AddWithValue("?", Trim(objWorkCode.WorkCode))
            ObjCommand.Parameters.AddWithValue("?", Trim(objWorkCode.WorkCodeName))
            ObjCommand.Parameters.AddWithValue("?", Trim(objWorkCode.Description))
            MyExecuteNonQuery(ObjCommand)
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike AddWorkCode, this only checks that the code is non-blank and does no duplicate
    ''' lookup. A message already present in objError also stops the update.
    ''' </summary>
    Public Shared Sub UpdateWorkCode(ByRef objWorkCode As Data.Master.WorkCode, ByRef objError As Data.Common.ErrorObj)
        If Trim(objWorkCode.WorkCode) = "" Then objError.Message = "Please enter WorkCode."
        If objError.Message <> "" Then Exit Sub

        Try
            setupDB()
            Dim ObjCommand As OleDbCommand = _
                 New OleDbCommand("Update WorkCodes set " & _
               "WorkCode=?," & _
               "WorkCodeName=?," & _
                "Description=? " & _
               "where WorkCode=?")
            ObjCommand.Parameters.AddWithValue("?", Trim(objWorkCode.WorkCode))
            ObjCommand.Parameters.AddWithValue("?", Trim(objWorkCode.WorkCodeName))
            ObjCommand.Parameters.AddWithValue("?", Trim(objWorkCode.Description))
            ' The where key is the same WorkCode value, bound as given without Trim. In effect
            ' only the name and description of the matched row change.
            ObjCommand.Parameters.AddWithValue("?", objWorkCode.WorkCode)
            MyExecuteNonQuery(ObjCommand)
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes by the trimmed code, so surrounding spaces in the argument do not affect which row
    ''' matches.
    ''' </summary>
    Public Shared Sub DeleteWorkCode(ByRef WorkCode As String, ByRef objError As Data.Common.ErrorObj)
        Try
            setupDB()
            Dim objCommand As OleDbCommand = New OleDbCommand("Delete From WorkCodes  where WorkCode= ?")
            objCommand.Parameters.AddWithValue("?", Trim(WorkCode))
            MyExecuteNonQuery(objCommand)
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the default view of the first filled table, already ordered by WorkCode by the
    ''' query. On failure ObjDataview keeps whatever the caller passed in.
    ''' </summary>
    Public Shared Sub GetWorkCodeList(ByRef ObjDataview As DataView, ByRef objError As Data.Common.ErrorObj)
        Try
            setupDB()
            Dim ObjCommand As New OleDbCommand
            ObjCommand.CommandText = "select * from WorkCodes order by WorkCode"
            Dim ds As New DataSet
            MyFill(ObjCommand, ds)
            ObjDataview = ds.Tables(0).DefaultView()
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up by the trimmed code and overwrites the passed object's fields in place. When no row
    ''' matches, the object is left unchanged and no error is set.
    ''' </summary>
    Public Shared Sub GetWorkCodeDetailsByWorkCode(ByRef ObjWorkCode As Data.Master.WorkCode, ByRef objError As Data.Common.ErrorObj)
        Try
            setupDB()
            Dim ObjCommand As New OleDbCommand
            ObjCommand.CommandText = "select * from WorkCodes where WorkCode= ?"
            ObjCommand.Parameters.AddWithValue("?", Trim(ObjWorkCode.WorkCode))
            Dim objDataReader As OleDbDataReader = MyExecuteReader(ObjCommand)
            If objDataReader.Read() Then
                ObjWorkCode.WorkCode = objDataReader("WorkCode")
                ObjWorkCode.WorkCodeName = objDataReader("WorkCodeName")
                ObjWorkCode.Description = objDataReader("Description")
            End If
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one RecordList per stored code, with Id set to WorkCode and Name set to
    ''' WorkCodeName, to the caller's list without clearing it first.
    ''' </summary>
    Public Shared Sub GetWorkCodeNamesList(ByRef objWorkCodeList As ArrayList, ByRef objError As Data.Common.ErrorObj)
        Try
            setupDB()
            Dim ObjCommand As New OleDbCommand
            ObjCommand.CommandText = "select * from WorkCodes order by WorkCode"
            Dim objDataReader As OleDbDataReader = _
            MyExecuteReader(ObjCommand)
            While objDataReader.Read()
                Dim objWorkCodeDetails As Data.Common.RecordList

                objWorkCodeDetails = New Data.Common.RecordList
                objWorkCodeDetails.Id = objDataReader("WorkCode")
                objWorkCodeDetails.Name = objDataReader("WorkCodeName")

                objWorkCodeList.Add(objWorkCodeDetails)

                ' This clears only the local variable; the list still holds the added object.
                objWorkCodeDetails = Nothing
            End While
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub
    ''' <summary>
    ''' Returns an empty string when the code can be added, otherwise the message to show. It opens
    ''' and closes its own connection, and the Finally still runs on the Exit Function paths, so the
    ''' connection is unloaded before AddWorkCode calls setupDB again.
    ''' </summary>
    Public Shared Function ValidateWorkCode(ByVal objWorkCode As Data.Master.WorkCode) As String
        If Trim(objWorkCode.WorkCode) = "" Then
            ValidateWorkCode = "Please enter WorkCode."
        Else
            Try
                setupDB()
                Dim ObjCommand As New OleDbCommand("Select WorkCode From WorkCodes Where WorkCode=  ?")
                ObjCommand.Parameters.AddWithValue("?", Trim(objWorkCode.WorkCode))
                Dim objDataReader As OleDbDataReader = MyExecuteReader(ObjCommand)
                If objDataReader.Read() Then
                    ValidateWorkCode = "WorkCode  already exists."
                    Exit Function
                End If
            Catch ex As Exception
                ValidateWorkCode = ex.Message
                Exit Function
            Finally
                UnloadDB(False)
            End Try
            ' Reached only when the lookup found no row and raised no error.
            ValidateWorkCode = ""
        End If
    End Function

    ''' <summary>
    ''' Merges log rows from the base view and from one monthly copy of that view for each calendar
    ''' month in the range. FilterExperession is inserted as raw SQL after where, and AscDesc is
    ''' inserted into the order by. Rows already present with the same UserId and LogDate are
    ''' skipped.
    ''' </summary>
    Public Shared Sub GetLogsforWorkCodeAttCalculation(ByRef SourceDataSet As DataSet, _
                                                       ByVal FilterExperession As String, _
                                                       ByRef objError As Data.Common.ErrorObj, _
                                                       ByVal strFromDate As String, ByVal strToDate As String, _
                                                       Optional ByVal AscDesc As String = " asc")
        Try
            setupDB()
            Dim objCommand As New OleDbCommand
            objCommand.CommandText = "select * from  ( " & vw_DevicelogsWorkcodeWise & " )  a  where " & FilterExperession & " order by StringCode" & AscDesc & " ,NumericCode " & AscDesc & ",LogDate Desc"
            MyFill(objCommand, SourceDataSet)

            ' This key is what lets GetDuplicateLogDetail use Rows.Find. If the base rows contain
            ' a repeated UserId and LogDate pair, setting the key throws and the outer Catch
            ' reports it.
            SourceDataSet.Tables(0).PrimaryKey = New DataColumn() {SourceDataSet.Tables(0).Columns("UserId"), SourceDataSet.Tables(0).Columns("LogDate")}

            Dim MonthlyLogTable As String
            Dim currentdate As Date
            currentdate = CDate(strFromDate)
            ' Months are compared as Year*12+Month, so the day of month is ignored. For example,
            ' November of year Y to February of Y+1 gives Y*12+11 up to Y*12+14, which is four
            ' passes.
            While (currentdate.Year * 12 + currentdate.Month) <= (CDate(strToDate).Year * 12 + CDate(strToDate).Month)
                MonthlyLogTable = vw_DevicelogsWorkcodeWise

                Dim TemporaryDatatable As New DataTable
                Dim month, year As Integer
                month = currentdate.Month
                year = currentdate.Year
                Dim MonthyrString As String
                MonthyrString = month & "_" & year
                MonthyrString = "DeviceLogs_" & MonthyrString
                ' Every occurrence of DeviceLogs in the view text is replaced. Month 3 yields
                ' DeviceLogs_3_ followed by the four-digit year, with no zero padding on the
                ' month.
                MonthlyLogTable = vw_DevicelogsWorkcodeWise.Replace("DeviceLogs", MonthyrString)

                objCommand.CommandText = "select * from  ( " & MonthlyLogTable & " )  a  where " & FilterExperession & " order by StringCode" & AscDesc & " ,NumericCode " & AscDesc & ",LogDate Desc"


                ' While the merged table is still empty, a month's rows are filled straight into
                ' it, and the key is set again because the fill may have created the table.
                If SourceDataSet.Tables(0).Rows.Count <= 0 Then
                    Try
                        MyFill(objCommand, SourceDataSet)
                        SourceDataSet.Tables(0).PrimaryKey = New DataColumn() {SourceDataSet.Tables(0).Columns("UserId"), SourceDataSet.Tables(0).Columns("LogDate")}
                    Catch ex As Exception

                    End Try


                Else
                    Try
                        ' Once rows exist, each month is read into a separate table so that only
                        ' rows whose key is not yet present are imported.
                        MyTableFill(objCommand, TemporaryDatatable)
                        Dim dv As DataView
                        dv = TemporaryDatatable.DefaultView
                        For i As Integer = 0 To dv.Count - 1 Step 1

                            Dim DuplicateLogdatarow As DataRow
                            ' Arguments go in as LogDate, table, UserId; GetDuplicateLogDetail
                            ' reorders them to match the key columns.
                            DuplicateLogdatarow = GetDuplicateLogDetail(dv(i)("LogDate"), SourceDataSet.Tables(0), dv(i)("UserId"))
                            If DuplicateLogdatarow Is Nothing Then
                                SourceDataSet.Tables(0).ImportRow(dv(i).Row)
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                End If

                currentdate = currentdate.AddMonths(1)
            End While
            ' Imported rows are appended at the end of the table, so the view is re-sorted with
            ' the same order the queries used.
            SourceDataSet.Tables(0).DefaultView.Sort = "StringCode " & AscDesc & " ,NumericCode " & AscDesc & ",LogDate Desc"
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Rows.Find needs the table's primary key and takes values in key column order, UserId then
    ''' LogDate. It returns Nothing when there is no match.
    ''' </summary>
    Public Shared Function GetDuplicateLogDetail(ByVal LogDate As String, ByVal dt_Logs As DataTable, ByVal UserId As String) As DataRow
        GetDuplicateLogDetail = dt_Logs.Rows.Find(New Object() {UserId, LogDate})
    End Function


    ''' <summary>
    ''' Collects distinct work codes from the base view and every monthly view in the range. A null
    ''' code and a code of 0 are both recorded as a single 0.
    ''' </summary>
    Public Shared Sub GetDistinctWorkCodeFromDevicelogs(ByRef WorkCodeList As ArrayList, _
                                                           ByVal FilterExperession As String, _
                                                            ByRef objError As Data.Common.ErrorObj, _
                                                            ByVal strFromDate As String, ByVal strToDate As String)
        Try
            setupDB()
            Dim objDataReader As OleDbDataReader
            Dim ObjCommand As New OleDbCommand
            ObjCommand.CommandText = "select distinct WorkCode from  ( " & vw_DevicelogsWorkcodeWise & " )  a  where " & FilterExperession
            objDataReader = MyExecuteReader(ObjCommand)
            ' In the base pass, flgZero allows only one 0. Other codes are added without a check
            ' because the query already returns distinct values.
            Dim flgZero As Boolean = True
            While objDataReader.Read()
                If IsDBNull(objDataReader("WorkCode")) Then
                    If flgZero = True Then WorkCodeList.Add(0)
                    flgZero = False
                ElseIf CInt(objDataReader("WorkCode")) = 0 Then
                    If flgZero = True Then
                        WorkCodeList.Add(0)
                        flgZero = False
                    End If
                Else
                    WorkCodeList.Add(objDataReader("WorkCode"))
                End If
            End While


            Dim MonthlyLogTable As String
            Dim currentdate As Date
            currentdate = CDate(strFromDate)
            While (currentdate.Year * 12 + currentdate.Month) <= (CDate(strToDate).Year * 12 + CDate(strToDate).Month)
                MonthlyLogTable = vw_DevicelogsWorkcodeWise

                Dim TemporaryDatatable As New DataTable
                Dim month, year As Integer
                month = currentdate.Month
                year = currentdate.Year
                Dim MonthyrString As String
                MonthyrString = month & "_" & year
                MonthyrString = "DeviceLogs_" & MonthyrString
                MonthlyLogTable = vw_DevicelogsWorkcodeWise.Replace("DeviceLogs", MonthyrString)
                ObjCommand.CommandText = "select distinct WorkCode from  ( " & MonthlyLogTable & " )  a  where " & FilterExperession
                Try
                    objDataReader = MyExecuteReader(ObjCommand)
                    ' Later passes check Contains before adding, since the same code can appear in
                    ' several months. flgZero is reset per month, but the Contains check still
                    ' keeps 0 from being added twice.
                    flgZero = True
                    While objDataReader.Read()
                        If IsDBNull(objDataReader("WorkCode")) Then
                            If WorkCodeList.Contains(0) = False Then
                                WorkCodeList.Add(0)
                            End If
                            flgZero = False
                        ElseIf CInt(objDataReader("WorkCode")) = 0 Then
                            If flgZero = True Then
                                If WorkCodeList.Contains(0) = False Then
                                    WorkCodeList.Add(0)
                                End If
                                flgZero = False
                            End If
                        Else
                            If WorkCodeList.Contains(objDataReader("WorkCode")) = False Then
                                WorkCodeList.Add(objDataReader("WorkCode"))
                            End If
                            flgZero = False
                        End If
                    End While
                Catch ex As Exception

                End Try

                ' Steps one calendar month at a time until the month index passes that of
                ' strToDate.
                currentdate = currentdate.AddMonths(1)
            End While
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub
#End Region
End Class
