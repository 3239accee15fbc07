Imports System.IO
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Databases for the tests: a new one made from the shipped schema (version 1.0), or a copy of
''' one that the admin's login has brought to 6.6. Each points the library's settings file at it.
''' </summary>
Public Module TestDatabase
    Public ReadOnly SchemaFile As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory,
        "../../../../src/eTimeTrackLiteLibrary/Database/eTimeTrackLite.sql"))
    Private Upgraded As String

    ''' <summary>A database at version 1.0, made from the schema file, used by the library from now on.</summary>
    Public Function CreateNew() As String
        Dim file As String = Path.Combine(Path.GetTempPath(), "etl-test-" & Guid.NewGuid().ToString("N") & ".db")
        Using conn As New SqliteConnection("Data Source=" & file)
            conn.Open()
            Using cmd As New SqliteCommand(IO.File.ReadAllText(SchemaFile), conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Use(file)
        Return file
    End Function

    ''' <summary>A copy of a database brought to 6.6 by the admin's login, used by the library from now on.</summary>
    Public Function CreateUpgraded() As String
        If Upgraded Is Nothing Then
            Dim file As String = CreateNew()
            Dim objUser As New eTimeTrackLiteLibrary.Data.Admin.User
            Dim objError As New ErrorObj
            objUser.Login = "admin"
            objUser.Password = "admin"
            UserManagement.GetLoginDetails(objUser, objError)
            DatabaseConnection.UnloadDB(True)
            Upgraded = file
        End If
        Dim copy As String = Path.Combine(Path.GetTempPath(), "etl-test-" & Guid.NewGuid().ToString("N") & ".db")
        IO.File.Copy(Upgraded, copy)
        Use(copy)
        Return copy
    End Function

    ''' <summary>Points the library's settings file at a database file.</summary>
    Public Sub Use(ByVal file As String)
        DatabaseConnection.UnloadDB(True)
        IO.File.WriteAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, DatabaseConnection.SettingsFile),
            New String() {"MS Access", file, "False"})
    End Sub

    ''' <summary>Runs a query on the library's current database and returns the first value.</summary>
    Public Function Scalar(ByVal sql As String) As Object
        Using conn As New SqliteConnection("Data Source=" & CurrentFile() & ";Journal Mode=WAL")
            conn.Open()
            Using cmd As New SqliteCommand(sql, conn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>Runs statements on the library's current database; returns the rows changed.</summary>
    Public Function Execute(ByVal sql As String) As Integer
        Using conn As New SqliteConnection("Data Source=" & CurrentFile() & ";Journal Mode=WAL")
            conn.Open()
            Using cmd As New SqliteCommand(sql, conn)
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    Public Function CurrentFile() As String
        Return IO.File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, DatabaseConnection.SettingsFile))(1)
    End Function
End Module
