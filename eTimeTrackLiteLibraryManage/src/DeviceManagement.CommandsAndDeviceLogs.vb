Imports System.Data.OleDb
Imports eTimeTrackLiteLibrary.Data.Common
Imports eTimeTrackLiteLibrary.Data.Master
Imports eTimeTrackLiteLibrary.Utility
Imports System.Web
Partial Public Class DeviceManagement
    Inherits DatabaseConnection

#Region "DeviceLogs"
    ''' <summary>
    ''' Loads the DeviceCommands row whose id is already in objDeviceCommand.DeviceCommandId and
    ''' replaces the caller's object with a new one holding Type, Title and DeviceCommand. With no
    ''' matching row, the passed object is left unchanged. A DBNull in any read column makes CStr
    ''' throw, and the message goes into a new ErrorObj.
    ''' </summary>
    Public Shared Sub GetDeviceCommandById(ByRef objDeviceCommand As DeviceCommand, ByRef objError As ErrorObj)
        Try
            setupDB()
            Dim drReader As OleDbDataReader
            Dim cmdReader As New OleDbCommand
            cmdReader.CommandText = "select * from DeviceCommands where DeviceCommandId= " & objDeviceCommand.DeviceCommandId

            drReader = MyExecuteReader(cmdReader)
            While drReader.Read()
                objDeviceCommand = New DeviceCommand
                With objDeviceCommand
                    .DeviceCommandId = CInt(drReader("DeviceCommandId"))
                    .Type = CStr(drReader("Type"))
                    .Title = CStr(drReader("Title"))
                    .DeviceCommand = CStr(drReader("DeviceCommand"))
                End With
            End While

        Catch ex As Exception

            objError = New ErrorObj
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub
  
    ''' <summary>
    ''' Appends each distinct DeviceLocation to the caller's list in sort order, with a null
    ''' location added as an empty string. objError must not be Nothing, because its Message is
    ''' cleared first; on failure it receives ex.ToString, stack trace included.
    ''' </summary>
    Public Shared Sub GetLocationlist(ByVal LocationList As ArrayList, ByRef objError As ErrorObj)
        objError.Message = ""

        Try
            Dim drReader As OleDbDataReader

            setupDB()
            Dim Location As String
            Dim cmd As New OleDbCommand("Select distinct DeviceLocation from Devices order by DeviceLocation")
            drReader = MyExecuteReader(cmd)
            While drReader.Read
                Location = ""
                If Not IsDBNull(drReader("DeviceLocation")) Then
                    Location = CStr(drReader("DeviceLocation"))
                End If
                LocationList.Add(Location)
            End While
        Catch ex As Exception

            objError.Message = ex.ToString
        Finally
            UnloadDB(False)
        End Try

    End Sub

    ''' <summary>
    ''' Lists one month's device logs joined with Devices for names and serial number. The table
    ''' name is built from strMonth and strYear exactly as passed, so their formatting must match
    ''' the stored DeviceLogs_ table names. FilterExpression is appended after "and" as raw SQL and
    ''' can use the dl alias in every branch. The result is the default view of the filled table.
    ''' </summary>
    Public Shared Sub GetDeviceLogList(ByRef objdataview As DataView, ByVal strMonth As String, ByVal strYear As String, ByVal strDeviceId As String, ByRef objError As ErrorObj, ByVal strDataLimit As String, ByVal FilterExpression As String)
        Dim cmd As OleDbCommand
        Dim strQuery As String
        Dim strTableName As String
        Dim sqlDtDeviceLogs As DataSet
        Try
            setupDB()
            strTableName = "DeviceLogs_" & strMonth & "_" & strYear
            cmd = New OleDbCommand
            Select Case DBTypeCode
                Case "123"
                    ' For code "123" the join is wrapped in a derived table aliased dl, and rows
                    ' with UserId 0 or less are dropped. The other two codes use an implicit join
                    ' that keeps every user id and exposes Devices columns through d.
                    strQuery = "Select " & strTableName & ".*,Devices.DeviceFName,Devices.DeviceSName,Devices.SerialNumber from " & strTableName & " INNER JOIN Devices ON " & strTableName & ".DeviceId=Devices.DeviceId"
                    cmd.CommandText = "select dl.* from( " & strQuery & ")dl where dl.UserId>0 "
                    If FilterExpression <> "" Then
                        cmd.CommandText += " and " + FilterExpression + ""
                    End If
                    ' An empty id or "0" means all devices; otherwise the id is bound to the
                    ' single ? placeholder.
                    If Not String.IsNullOrEmpty(strDeviceId) And strDeviceId <> "0" Then
                        cmd.CommandText = cmd.CommandText + " and dl.DeviceId=?"
                        cmd.Parameters.AddWithValue("@DeviceId", strDeviceId)
                    End If

                Case "789"
                    cmd.CommandText = "select * from "
                    cmd.CommandText = cmd.CommandText + strTableName + " as dl,Devices as d where dl.DeviceId=d.DeviceId"
                    If FilterExpression <> "" Then
                        cmd.CommandText = cmd.CommandText + " and " + FilterExpression + " "
                    End If
                    If Not String.IsNullOrEmpty(strDeviceId) And strDeviceId <> "0" Then
                        cmd.CommandText = cmd.CommandText + " and dl.DeviceId=?"
                        cmd.Parameters.AddWithValue("@DeviceId", strDeviceId)
                    End If
                Case "319"
                    cmd.CommandText = "select * from "
                    cmd.CommandText = cmd.CommandText + strTableName + " as dl,Devices as d where dl.DeviceId=d.DeviceId"
                    If FilterExpression <> "" Then
                        cmd.CommandText = cmd.CommandText + " and " + FilterExpression + " "
                    End If
                    If Not String.IsNullOrEmpty(strDeviceId) And strDeviceId <> "0" Then
                        cmd.CommandText = cmd.CommandText + " and dl.DeviceId=?"
                        cmd.Parameters.AddWithValue("@DeviceId", strDeviceId)
                    End If
            End Select

            sqlDtDeviceLogs = New DataSet
            MyFill(cmd, sqlDtDeviceLogs)
            objdataview = sqlDtDeviceLogs.Tables(0).DefaultView

        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub
    ''' <summary>
    ''' Returns one page of a month's device logs through three nested TOP queries. The inner one
    ''' takes the newest intPageIndex*intPageSize rows by DownloadDate, the middle one keeps the
    ''' oldest intGettingRecords of those, and the outer one orders them newest first again. For
    ''' example, page index 3, size 20 and 20 records gives the 41st to 60th newest rows, the third
    ''' page; page index counts from 1.
    ''' </summary>
    Public Shared Sub GetDeviceLogList1(ByRef objdataview As DataView, ByVal strMonth As String, ByVal strYear As String, ByVal strDeviceId As String, ByRef objError As ErrorObj, ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGettingRecords As Integer)
        Dim cmd As OleDbCommand
        Dim strQuery As String
        Dim strTableName As String
        Dim sqlDtDeviceLogs As DataSet
        Try
            setupDB()
            strTableName = "DeviceLogs_" & strMonth & "_" & strYear
            cmd = New OleDbCommand
            Dim strDeviceIdtext As String = ""
            ' The parameter can be added before the text exists because binding happens at
            ' execution; the only ? sits in the innermost query.
            If Not String.IsNullOrEmpty(strDeviceId) And strDeviceId <> "0" Then
                strDeviceIdtext = " and dl.DeviceId=?"
                cmd.Parameters.AddWithValue("@DeviceId", strDeviceId)
            End If
            strQuery = "Select DeviceLogId,DownloadDate,UserId,LogDate,DeviceSName,SerialNumber from( select top  " & intGettingRecords & " DeviceLogId,DownloadDate,UserId,LogDate,DeviceSName,SerialNumber "
            strQuery += "  from( select top " & intPageIndex * intPageSize & " dl.DeviceLogId,dl.DownloadDate,dl.UserId,dl.LogDate,d.DeviceSName,d.SerialNumber from Devices as d, " & strTableName & " as dl  where dl.DeviceId=d.DeviceId " & strDeviceIdtext & " "
            strQuery += " order by DownloadDate Desc ) as Device1 order by DownloadDate Asc) as Device2  order by DownloadDate Desc"
            cmd.CommandText = strQuery
            sqlDtDeviceLogs = New DataSet
            MyFill(cmd, sqlDtDeviceLogs)
            objdataview = sqlDtDeviceLogs.Tables(0).DefaultView

        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB(False)
        End Try
    End Sub

    ''' <summary>
    ''' Counts the month table's log rows that match a Devices row. Any exception leaves the result
    ''' at 0, so a missing month table reads as an empty month.
    ''' </summary>
    Public Shared Function GetDevicesCount(ByVal strMonth As String, ByVal strYear As String) As Long
        GetDevicesCount = 0
        Try
            setupDB()
            Dim cmd As OleDbCommand
            Dim strTableName As String
            Dim sqlDtDeviceLogs As DataSet
            strTableName = "DeviceLogs_" & strMonth & "_" & strYear
            cmd = New OleDbCommand
            cmd.CommandText = "select Count(1) as RCount from "
            cmd.CommandText = cmd.CommandText + strTableName + " as dl,Devices as d where dl.DeviceId=d.DeviceId"
            sqlDtDeviceLogs = New DataSet
            MyFill(cmd, sqlDtDeviceLogs)
            GetDevicesCount = Convert.ToInt64(sqlDtDeviceLogs.Tables(0).Rows(0).Item("RCount"))
        Catch ex As Exception
        Finally
            UnloadDB(False)
        End Try
    End Function
#End Region

End Class
