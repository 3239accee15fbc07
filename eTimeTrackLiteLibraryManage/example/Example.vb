Imports eTimeTrackLiteLibrary
Imports eTimeTrackLiteLibrary.Data.Common
Imports eTimeTrackLiteLibrary.Data.Master
Imports eTimeTrackLiteLibrary.Manage

''' <summary>
''' Logs in (which upgrades the database), registers a device when a serial number and name are
''' given, and prints the database version and the device list.
''' Usage: Example.exe settings-file login password [serial-number device-name]
''' </summary>
Module Example
    Function Main(ByVal args() As String) As Integer
        DatabaseConnection.SettingsFile = IO.Path.GetFullPath(args(0))
        Dim objUser As New Data.Admin.User
        Dim objError As New ErrorObj
        objUser.Login = args(1)
        objUser.Password = args(2)
        UserManagement.GetLoginDetails(objUser, objError)
        If objError.Message <> "" Or objUser.UserId = 0 Then
            Console.WriteLine("Login failed. " & objError.Message)
            Return 1
        End If

        If args.Length > 4 Then
            Dim objDevice As New Device
            Dim DeviceId As Integer
            objDevice.SerialNumber = args(3)
            objDevice.DeviceFName = args(4)
            objDevice.DeviceSName = args(4)
            objDevice.DeviceDirection = "inout"
            objDevice.ConnectionType = "Tcp/IP"
            objDevice.IpAddress = "127.0.0.1"
            objDevice.CommKey = "0"
            objDevice.DeviceType = "Attendance"
            DeviceManagement.AddDevice(DeviceId, objDevice, objError)
            If objError.Message <> "" Then Console.WriteLine(objError.Message)
        End If

        ' Mono's System.Data has an OleDbCommand too, so the library's own is created by name.
        Dim objCommand As Object = GetType(DatabaseConnection).Assembly.CreateInstance("System.Data.OleDb.OleDbCommand")
        objCommand.CommandText = "select Version from MasterSettings"
        Dim objReader = DatabaseConnection.MyExecuteReader(objCommand)
        If objReader.Read() Then Console.WriteLine("Version: " & objReader("Version"))
        DatabaseConnection.UnloadDB()

        Dim objDevices As DataView = Nothing
        DeviceManagement.GetDeviceDetails(objDevices, objError)
        For Each objRow As DataRowView In objDevices
            Console.WriteLine("Device " & objRow("DeviceId") & ": " & objRow("SerialNumber") & " " & objRow("DeviceFName"))
        Next
        Return 0
    End Function
End Module
