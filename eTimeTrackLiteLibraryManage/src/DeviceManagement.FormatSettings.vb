' Reads and writes the export format settings kept in the LogRecordFormat table.
' GetLogRecordsFormatSettings opens the database with setupDB, copies the first row into its ByRef
' outputs (substituting defaults for null columns) and closes the connection with UnloadDB.
' SaveFormatSettings runs Validation first, then replaces the table contents by deleting every row
' and inserting one row built from a FormatSettings object. Nothing is thrown to the caller: every
' path reports problems through the Message of a newly assigned ErrorObj, so callers must inspect
' it after each call.
Imports System.Data.OleDb
Imports eTimeTrackLiteLibrary.Data.Transaction
Imports eTimeTrackLiteLibrary.Data.Common
Imports eTimeTrackLiteLibrary.Data.Master
Imports System.IO
Partial Public Class DeviceManagement
    Inherits DatabaseConnection


    ''' <summary>
    ''' Fills every output from the first row returned; when the table is empty, the outputs keep
    ''' whatever values the caller passed in, and only the error message changes.
    ''' </summary>
    Public Shared Sub GetLogRecordsFormatSettings(ByRef Status As Boolean, ByRef FileName As String, ByRef PrefixFileName As String, ByRef FileFormat As String, _
                       ByRef Separator As String, _
                       ByRef DataField1 As String, ByRef DataField2 As String, ByRef DataField3 As String _
                      , ByRef DataField4 As String, ByRef DataField5 As String, ByRef DataField6 As String _
                      , ByRef DataField7 As String, ByRef DataField8 As String, ByRef DataField9 As String _
                      , ByRef Format1 As String, ByRef Format2 As String, ByRef Format3 As String _
                      , ByRef Format4 As String, ByRef Format5 As String, ByRef Format6 As String _
                      , ByRef Format7 As String, ByRef Format8 As String, ByRef Format9 As String _
                      , ByRef Lbl1 As String, ByRef Lbl2 As String, ByRef InDir As String, ByRef OutDir As String _
                      , ByRef BreakIn As String, ByRef BreakOut As String, ByRef SqlStatus As Boolean, ByRef MSAccessStatus As Boolean _
                      , ByRef OracleStatus As Boolean, ByRef objErrorObj As Data.Common.ErrorObj)
        Call setupDB()
        Dim mySQL As String
        Dim myCommand As New OleDbCommand
        Dim myReader As OleDbDataReader
        ' A fresh ErrorObj is assigned before any work, so a message left from an earlier call is
        ' dropped.
        objErrorObj = New Data.Common.ErrorObj
        Try

            ' There is no WHERE or ORDER BY and only one Read is made, so only the first row
            ' counts; SaveFormatSettings keeps the table to a single row by deleting before it
            ' inserts.
            mySQL = "select  *  from   LogRecordFormat"
            myCommand = New OleDbCommand(mySQL)
            myReader = MyExecuteReader(myCommand)
            If myReader.Read Then
                ' A null Status yields the text "True", which CBool turns into True, so a missing
                ' flag means enabled.
                Status = CBool(IIf(IsDBNull(myReader.Item("Status")), "True", myReader.Item("Status")))
                ' IIf returns Object, and the assignment relies on implicit conversion to String;
                ' both branches are evaluated, which is harmless here because each is a plain
                ' column read.
                FileName = (IIf(IsDBNull(myReader.Item("FileName")), "yyyyMMdd", myReader.Item("FileName")))
                PrefixFileName = IIf(IsDBNull(myReader.Item("PrefixFileName")), "yyyyMMdd", myReader.Item("PrefixFileName"))
                FileFormat = IIf(IsDBNull(myReader.Item("FileFormat")), "txt", myReader.Item("FileFormat"))
                Separator = IIf(IsDBNull(myReader.Item("Separator")), "Space", myReader.Item("Separator"))
                ' Unset data field slots come back as "NONE" rather than empty text.
                DataField1 = IIf(IsDBNull(myReader.Item("DataField1")), "NONE", myReader.Item("DataField1"))
                DataField2 = IIf(IsDBNull(myReader.Item("DataField2")), "NONE", myReader.Item("DataField2"))
                DataField3 = IIf(IsDBNull(myReader.Item("DataField3")), "NONE", myReader.Item("DataField3"))
                DataField4 = IIf(IsDBNull(myReader.Item("DataField4")), "NONE", myReader.Item("DataField4"))
                DataField5 = IIf(IsDBNull(myReader.Item("DataField5")), "NONE", myReader.Item("DataField5"))
                DataField6 = IIf(IsDBNull(myReader.Item("DataField6")), "NONE", myReader.Item("DataField6"))
                DataField7 = IIf(IsDBNull(myReader.Item("DataField7")), "NONE", myReader.Item("DataField7"))
                DataField8 = IIf(IsDBNull(myReader.Item("DataField8")), "NONE", myReader.Item("DataField8"))
                DataField9 = IIf(IsDBNull(myReader.Item("DataField9")), "NONE", myReader.Item("DataField9"))
                ' Formats, labels, directories and break codes fall back to empty strings.
                Format1 = IIf(IsDBNull(myReader.Item("Format1")), "", myReader.Item("Format1"))
                Format2 = IIf(IsDBNull(myReader.Item("Format2")), "", myReader.Item("Format2"))
                Format3 = IIf(IsDBNull(myReader.Item("Format3")), "", myReader.Item("Format3"))
                Format4 = IIf(IsDBNull(myReader.Item("Format4")), "", myReader.Item("Format4"))
                Format5 = IIf(IsDBNull(myReader.Item("Format5")), "", myReader.Item("Format5"))
                Format6 = IIf(IsDBNull(myReader.Item("Format6")), "", myReader.Item("Format6"))
                Format7 = IIf(IsDBNull(myReader.Item("Format7")), "", myReader.Item("Format7"))
                Format8 = IIf(IsDBNull(myReader.Item("Format8")), "", myReader.Item("Format8"))
                Format9 = IIf(IsDBNull(myReader.Item("Format9")), "", myReader.Item("Format9"))
                Lbl1 = IIf(IsDBNull(myReader.Item("Lbl1")), "", myReader.Item("Lbl1"))
                Lbl2 = IIf(IsDBNull(myReader.Item("Lbl2")), "", myReader.Item("Lbl2"))
                InDir = IIf(IsDBNull(myReader.Item("InDir")), "", myReader.Item("InDir"))
                OutDir = IIf(IsDBNull(myReader.Item("OutDir")), "", myReader.Item("OutDir"))
                BreakIn = IIf(IsDBNull(myReader.Item("BreakIn")), "", myReader.Item("BreakIn"))
                BreakOut = IIf(IsDBNull(myReader.Item("BreakOut")), "", myReader.Item("BreakOut"))
                ' These three columns are converted without a null check, so a null value raises
                ' an exception here; the Catch turns it into the message, and outputs assigned
                ' above keep their new values.
                SqlStatus = CBool(myReader.Item("SqlStatus"))
                MSAccessStatus = CBool(myReader.Item("MSAccessStatus"))
                OracleStatus = CBool(myReader.Item("OracleStatus"))

            Else
                objErrorObj.Message = "LogFormat  Setting Details Is Missing In Database"

            End If


        Catch ex As Exception

            ' Exceptions are swallowed into the message rather than rethrown.
            objErrorObj.Message = ex.Message

        Finally
            ' Runs on success, on an empty table and after an exception, so the connection opened
            ' at the top is always released.
            Call UnloadDB(False)
        End Try
    End Sub
    ''' <summary>
    ''' Saves only when Validation passes; otherwise the database is never opened, and the caller
    ''' sees the message Validation wrote.
    ''' </summary>
    Public Shared Sub SaveFormatSettings(ByVal objFormatSettings As FormatSettings, ByRef objErrorObj As ErrorObj)
        objErrorObj = New Data.Common.ErrorObj
        If Validation(objFormatSettings, objErrorObj) Then
            Call setupDB()

            Dim mysql As String
            Dim mysql1 As String
            Dim myCmd As New OleDbCommand
            ' Clearing the table first keeps it to a single settings row for the reader above.
            mysql = " Delete from LogRecordFormat "
            Try
                myCmd = New OleDbCommand(mysql)
                Call MyExecuteNonQuery(myCmd)
            Catch ex As Exception
                ' A failed delete records its message, but the insert is still attempted; if the
                ' insert also fails, its message replaces this one.
                objErrorObj.Message = ex.Message
            End Try

            ' The 32 columns match the 32 placeholders; OleDb binds ? markers by position, so the
            ' values array below must stay in exactly this column order.
            mysql1 = "Insert into  LogRecordFormat(Status,FileName,PrefixFileName,FileFormat,Separator,DataField1,DataField2,DataField3," & _
            "DataField4,DataField5,DataField6,DataField7,DataField8,DataField9,Format1,Format2,Format3,Format4,Format5,Format6,Format7,Format8,Format9," & _
            "Lbl1,Lbl2,InDir,OutDir,BreakIn,BreakOut,SqlStatus,MSAccessStatus,OracleStatus)values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
            ' In VB, comparing a String to Nothing is also true for "", so both null and empty
            ' properties are stored as "". The first value is UploadlogToTxtFile's text and feeds
            ' Status; Out_Dir_lbl_Name and Out_Dir_txtBox_name feed Lbl1 and Lbl2. The three flags
            ' are stored as their ToString text, for example True becomes "True", which CBool in
            ' the reader converts back.
            Dim values As Object() = {IIf(objFormatSettings.UploadlogToTxtFile.ToString = Nothing, "", objFormatSettings.UploadlogToTxtFile.ToString), IIf(objFormatSettings.FileName = Nothing, "", objFormatSettings.FileName), IIf(objFormatSettings.PrefixFileName = Nothing, "", objFormatSettings.PrefixFileName), IIf(objFormatSettings.FileExtenstion = Nothing, "", objFormatSettings.FileExtenstion), _
            IIf(objFormatSettings.FieldSeperator = Nothing, "", objFormatSettings.FieldSeperator), IIf(objFormatSettings.Field_1_Name = Nothing, "", objFormatSettings.Field_1_Name), IIf(objFormatSettings.Field_2_Name = Nothing, "", objFormatSettings.Field_2_Name), _
            IIf(objFormatSettings.Field_3_Name = Nothing, "", objFormatSettings.Field_3_Name), IIf(objFormatSettings.Field_4_Name = Nothing, "", objFormatSettings.Field_4_Name), IIf(objFormatSettings.Field_5_Name = Nothing, "", objFormatSettings.Field_5_Name), _
            IIf(objFormatSettings.Field_6_Name = Nothing, "", objFormatSettings.Field_6_Name), IIf(objFormatSettings.Field_7_Name = Nothing, "", objFormatSettings.Field_7_Name), IIf(objFormatSettings.Field_8_Name = Nothing, "", objFormatSettings.Field_8_Name), _
            IIf(objFormatSettings.Field_9_Name = Nothing, "", objFormatSettings.Field_9_Name), IIf(objFormatSettings.Field_1_Format = Nothing, "", objFormatSettings.Field_1_Format), IIf(objFormatSettings.Field_2_Format = Nothing, "", objFormatSettings.Field_2_Format), _
            IIf(objFormatSettings.Field_3_Format = Nothing, "", objFormatSettings.Field_3_Format), IIf(objFormatSettings.Field_4_Format = Nothing, "", objFormatSettings.Field_4_Format), IIf(objFormatSettings.Field_5_Format = Nothing, "", objFormatSettings.Field_5_Format), _
            IIf(objFormatSettings.Field_6_Format = Nothing, "", objFormatSettings.Field_6_Format), IIf(objFormatSettings.Field_7_Format = Nothing, "", objFormatSettings.Field_7_Format), IIf(objFormatSettings.Field_8_Format = Nothing, "", objFormatSettings.Field_8_Format), _
            IIf(objFormatSettings.Field_9_Format = Nothing, "", objFormatSettings.Field_9_Format), IIf(objFormatSettings.Out_Dir_lbl_Name = Nothing, "", objFormatSettings.Out_Dir_lbl_Name), IIf(objFormatSettings.Out_Dir_txtBox_name = Nothing, "", objFormatSettings.Out_Dir_txtBox_name), _
            IIf(objFormatSettings.In_Dir_txtbox_Value = Nothing, "", objFormatSettings.In_Dir_txtbox_Value), IIf(objFormatSettings.Out_Dir_txtbox_Value = Nothing, "", objFormatSettings.Out_Dir_txtbox_Value), _
            IIf(objFormatSettings.BreakIn_txtbx_value = Nothing, "", objFormatSettings.BreakIn_txtbx_value), IIf(objFormatSettings.BreakOut_txtbx_value = Nothing, "", objFormatSettings.BreakOut_txtbx_value), objFormatSettings.SqlStatus.ToString, _
            objFormatSettings.MSAccessStatus.ToString, objFormatSettings.OracleStatus.ToString}
            Try
                myCmd = New OleDbCommand(mysql1)
                ' Every parameter gets the same name, "?", because OleDb ignores names and matches
                ' parameters by order.
                For Each value As Object In values
                    myCmd.Parameters.AddWithValue("?", value)
                Next
                Call MyExecuteNonQuery(myCmd)
            Catch ex As Exception
                objErrorObj.Message = ex.Message
            Finally
                ' This Finally is the only place the connection is closed, and it runs whether the
                ' insert succeeds or fails.
                Call UnloadDB(False)
            End Try
        End If


    End Sub
    ''' <summary>
    ''' Returns False at the first failed check. Example: "csv" passes the length test, while "xlsx"
    ''' (4 characters) is rejected. The same ErrorObj is then passed to
    ''' ValidateForDistinctDataFieldName so that it can set the message.
    ''' </summary>
    Public Shared Function Validation(ByVal objFormatSettings As FormatSettings, ByRef objErrorObj As ErrorObj) As Boolean

        objErrorObj = New Data.Common.ErrorObj
        ' Because a String compared to "" is also true for Nothing, a missing extension stops
        ' here, before .Length is read on the next branch.
        If objFormatSettings.FileExtenstion = "" Then
            objErrorObj.Message = "Please Enter File Extension."
            Return False
        ElseIf objFormatSettings.FileExtenstion.Length > 3 Then
            objErrorObj.Message = "File Extension Length must not be greater than 3"
            Return False
        End If

        If (ValidateForDistinctDataFieldName(objFormatSettings, objErrorObj) = False) Then
            Return False
        End If

        Return True
    End Function

End Class
