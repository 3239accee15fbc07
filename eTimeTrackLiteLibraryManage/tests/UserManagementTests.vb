Imports System.Linq
Imports eTimeTrackLiteLibrary.Data.Admin

''' <summary>
''' Log in (which upgrades the database to 6.6), the upgrade from a middle version, and the
''' application users of UserManagement.
''' </summary>
Public Class UserManagementTests

    ''' <summary>
    ''' Asserts an empty message even for a wrong password, which leaves the user unfilled rather
    ''' than reporting an error.
    ''' </summary>
    Private Shared Function Login(ByVal Name As String, ByVal Password As String) As User
        Dim objUser As New User, objError As New ErrorObj
        objUser.Login = Name
        objUser.Password = Password
        UserManagement.GetLoginDetails(objUser, objError)
        Assert.Equal("", objError.Message)
        Return objUser
    End Function

    ''' <summary>
    ''' Company and permission ids go in as ArrayLists built from Integer arrays, with a fixed
    ''' password and role.
    ''' </summary>
    Private Shared Function NewUser(ByVal Name As String, ByVal Companies As Integer(), ByVal Permissions As Integer()) As User
        Dim objUser As New User
        objUser.Login = Name
        objUser.Password = "pw"
        objUser.RoleName = "Clerk"
        objUser.CompanyList = New ArrayList(Companies)
        objUser.PermissionList = New ArrayList(Permissions)
        Return objUser
    End Function

    ''' <summary>
    ''' AddUser sets UserId on the object it is given, so the new id is read back from it.
    ''' </summary>
    Private Shared Function Add(ByVal objUser As User) As Integer
        Dim objError As New ErrorObj
        UserManagement.AddUser(objUser, objError)
        Assert.Equal("", objError.Message)
        Return objUser.UserId
    End Function

    Private Shared Function Column(ByVal Sql As String) As String
        ' Convert.ToString turns a DBNull or Nothing result into "", so empty query results
        ' compare as empty strings.
        Return Convert.ToString(TestDatabase.Scalar(Sql))
    End Function

    ''' <summary>The schema version and every table's row count.</summary>
    Private Shared Function Snapshot() As String
        ' group_concat joins with commas by default, and the Split undoes this. Each name is
        ' bracketed in the count query.
        Dim Tables = Column("select group_concat(name) from sqlite_master where type='table'").Split(","c)
        Return Column("PRAGMA schema_version") & ":" & String.Join(",", Tables.Select(Function(t) t & "=" & Column("select count(*) from [" & t & "]")))
    End Function

    Private Const TableAndColumnCount As String = "select count(distinct m.name)||','||count(*) from sqlite_master m, pragma_table_info(m.name) p where m.type='table' and m.name not like 'sqlite!_%' escape '!'"

#Region "Log in and upgrade"

    <Fact>
    Public Sub GetLoginDetails_UpgradesANewDatabaseTo66AndFillsTheAdmin()
        ' CreateNew gives a version 1.0 database, so this login runs every upgrade step.
        TestDatabase.CreateNew()
        Dim Admin = Login("admin", "admin")
        Assert.Equal("eTimeTrackLite 6.6", Column("select Version from MasterSettings"))
        ' The 82 tables and 847 columns of the 6.6 schema, and the rows the steps insert.
        Assert.Equal("82,847", Column(TableAndColumnCount))
        Assert.Equal("0", Column("select count(PayrollFormulaId) from PayrollFormulas"))
        ' Counts the rows the steps insert, such as 33 operation log types, 6 attendance states
        ' and 23 verification modes, down to the two attendance and canteen devices with a 300
        ' timeout.
        Assert.Equal("33,6,23,1,1,1,1,1,1,1,2", Column("select (select count(*) from DeviceOperationLogTypes)||','||(select count(*) from AttendanceStates)||','||" &
            "(select count(*) from VerificationMode)||','||(select count(*) from TimeZones)||','||(select count(*) from LogRecordFormat)||','||(select count(*) from MailDetails)||','||" &
            "(select count(*) from ParallelAttLogExportDetails)||','||(select count(*) from WorkCodes)||','||(select count(*) from ParallelDatabaseDetails where InValue='in' and LogDateFormat<>'')||','||" &
            "(select count(*) from CanteenItems where CanteenItemName='Snacks')||','||(select count(*) from Devices where DeviceType in ('Attendance','Canteen') and TimeOut='300')"))

        ' The administrator gets id 1, both flags True, company list "1", and the permission ids
        ' as one comma-separated string.
        Assert.Equal({"1", "Administrator", "True", "True", "1", "1,2,3,4,5,85,86,87"}, {CStr(Admin.UserId), Admin.RoleName, CStr(Admin.IsAdmin), CStr(Admin.AccessInvisible), Admin.CompanyIdList, Admin.PermissionIdList})
        Assert.Equal("Edit Leave Summary", Admin.PermissionNameList(0))
        ' PermissionList(7) is the eighth entry, matching the last id in the list, 87.
        Assert.Equal(87, CType(Admin.PermissionList(7), RecordList).Id)
    End Sub

    <Fact>
    Public Sub GetLoginDetails_WrongPasswordFillsNothingAndASecondLoginChangesNothing()
        TestDatabase.CreateUpgraded()
        Dim Before = Snapshot()
        ' A wrong password leaves UserId 0 and both id lists Nothing, while PermissionList is
        ' empty rather than Nothing.
        Dim Stranger = Login("admin", "wrong")
        Assert.Equal(0, Stranger.UserId)
        Assert.Null(Stranger.CompanyIdList)
        Assert.Null(Stranger.PermissionIdList)
        Assert.Empty(Stranger.PermissionList)
        Assert.Equal(1, Login("admin", "admin").UserId)
        ' An unchanged snapshot means the second login on a 6.6 database changed neither the
        ' schema nor any row count.
        Assert.Equal(Before, Snapshot())
    End Sub

    <Fact>
    Public Sub GetLoginDetails_UpgradesA43DatabaseWithItsDataTo66()
        TestDatabase.CreateNew()
        ' A database the 4.3 program left: the steps up to 4.2 to 4.3, then its users' data.
        For Each objStep In GetType(UserManagement).GetMethods().Where(Function(m) m.Name.StartsWith("UPdateVersion") AndAlso m.Name < "UPdateVersion43").OrderBy(Function(m) m.Name)
            objStep.Invoke(Nothing, Nothing)
        Next
        ' The library's connection is unloaded before the test's own connections read and change
        ' the file.
        DatabaseConnection.UnloadDB()
        Assert.Equal("eTimeTrackLite 4.3", Column("select Version from MasterSettings"))
        ' Builds data in the 4.3 form: Saturdays as 'Alt(2,4)', one grace time, leave types
        ' including a deleted 'del_SL', two logs for the same employee and day, and logs naming
        ' their leave type as text.
        TestDatabase.Execute("update Categories set WhichSaturday='Alt(2,4)', GraceTime=10; insert into LeaveTypes(LeaveTypeId,LeaveTypeSName) values(1,'CL'),(2,'del_SL');" &
            "insert into AttendanceLogs(AttendanceLogId,AttendanceDate,EmployeeId,LeaveType) values(10,'2020-01-01 00:00:00',1,'CL'),(11,'2020-01-01 00:00:00',1,'CL'),(12,'2020-01-02 00:00:00',1,'SL')")

        Login("admin", "admin")
        Assert.Equal("eTimeTrackLite 6.6", Column("select Version from MasterSettings"))
        Assert.Equal("82,847", Column(TableAndColumnCount))
        ' 4.3: leave type ids; 4.7: one log per employee and day; 5.3: early-going grace; 6.0: Saturdays as a list.
        Assert.Equal("11:1,12:2", Column("select group_concat(AttendanceLogId||':'||cast(LeaveTypeId as integer)) from (select * from AttendanceLogs order by AttendanceLogId)"))
        ' 'Alt(2,4)' becomes the list '2,4,', and the early-going grace takes the old GraceTime of
        ' 10.
        Assert.Equal("2,4,|10", Column("select WhichSaturday||'|'||EarlyGoingGraceTime from Categories"))
    End Sub

#End Region

#Region "Application users"

    <Fact>
    Public Sub AddUser_StoresTheUserWithItsCompaniesAndPermissions()
        TestDatabase.CreateUpgraded()
        ' The padded name is stored trimmed. Id 2 follows the administrator's 1.
        Dim UserId = Add(NewUser(" clerk ", {1}, {3, 85}))
        Assert.Equal(2, UserId)
        ' IsAdmin, AccessI and RecordStatus are stored as 0, 0 and 1.
        Assert.Equal("clerk|pw|Clerk|0|0|1", Column("select LoginName||'|'||LoginPassword||'|'||RoleName||'|'||IsAdmin||'|'||AccessI||'|'||RecordStatus from Users where UserId=2"))
        Assert.Equal("1|3,85", Column("select (select group_concat(CompanyId) from UserCompanies where UserId=2)||'|'||(select group_concat(PermissionId) from UserPermissions where UserId=2)"))
        Dim Clerk = Login("clerk", "pw")
        ' After login, both lists come back as comma-separated strings.
        Assert.Equal({"2", "1", "3,85"}, {CStr(Clerk.UserId), Clerk.CompanyIdList, Clerk.PermissionIdList})
        ' An administrator needs no companies or permissions: the lists are left unset.
        Assert.Equal(3, Add(New User With {.Login = "boss", .Password = "pw", .RoleName = "Admin", .IsAdmin = True}))
    End Sub

    <Fact>
    Public Sub GetUserDetails_ReadsTheUserWithItsCompaniesAndPermissions()
        TestDatabase.CreateUpgraded()
        Dim objUser As New User, objError As New ErrorObj
        objUser.UserId = Add(NewUser("clerk", {1}, {3, 85}))
        UserManagement.GetUserDetails(objUser, objError)
        Assert.Equal("", objError.Message)
        Assert.Equal({"clerk", "pw", "Clerk", "False", "False"}, {objUser.Login, objUser.Password, objUser.RoleName, CStr(objUser.IsAdmin), CStr(objUser.AccessInvisible)})
        ' GetUserDetails fills the lists with Integer ids. The permission order is not fixed, so
        ' it is sorted first.
        Assert.Equal({1}, objUser.CompanyList.Cast(Of Integer)())
        Assert.Equal({3, 85}, objUser.PermissionList.Cast(Of Integer)().OrderBy(Function(i) i))
    End Sub

    <Fact>
    Public Sub UpdateUser_RewritesTheUserAndReplacesItsCompaniesAndPermissions()
        TestDatabase.CreateUpgraded()
        Dim objUser = NewUser("clerk", {1}, {3, 85}), objError As New ErrorObj
        Add(objUser)
        ' Login, password, role and admin flag change. Companies stay {1}, and permissions become
        ' {1}.
        objUser.Login = "boss" : objUser.Password = "pw2" : objUser.RoleName = "Boss" : objUser.IsAdmin = True
        objUser.PermissionList = New ArrayList({1})
        ' The logged-in administrator is passed as the second argument.
        UserManagement.UpdateUser(objUser, Login("admin", "admin"), objError)
        Assert.Equal("", objError.Message)
        ' IsAdmin True is stored as -1, Visual Basic's integer value for True. The company row
        ' remains, and the permissions are replaced.
        Assert.Equal("boss|pw2|Boss|-1|1|1", Column("select LoginName||'|'||LoginPassword||'|'||RoleName||'|'||IsAdmin||'|'||(select group_concat(CompanyId) from UserCompanies where UserId=2)||'|'||(select group_concat(PermissionId) from UserPermissions where UserId=2) from Users where UserId=2"))
    End Sub

    <Fact>
    Public Sub DeleteUser_MarksTheUserDeletedSoItCanNoLongerLogIn()
        TestDatabase.CreateUpgraded()
        Dim objError As New ErrorObj
        UserManagement.DeleteUser(Add(NewUser("clerk", {1}, {3})), objError)
        Assert.Equal("", objError.Message)
        ' Deleting renames the user to del_clerk, sets RecordStatus 0, and removes the company and
        ' permission rows.
        Assert.Equal("del_clerk|0|0", Column("select LoginName||'|'||RecordStatus||'|'||((select count(*) from UserCompanies where UserId=2)+(select count(*) from UserPermissions where UserId=2)) from Users where UserId=2"))
        ' Logging in with the old name finds no user and leaves UserId 0.
        Assert.Equal(0, Login("clerk", "pw").UserId)
        ' The name is free again.
        Assert.Equal(3, Add(NewUser("clerk", {1}, {3})))
    End Sub

    <Fact>
    Public Sub GetUsersList_ListsActiveUsersAndHidesAccessIUsersUnlessAsked()
        TestDatabase.CreateUpgraded()
        Dim objError As New ErrorObj, objView As DataView = Nothing
        Add(NewUser("clerk", {1}, {3}))
        UserManagement.DeleteUser(Add(NewUser("gone", {1}, {3})), objError)
        UserManagement.GetUsersList(objView, False, objError)
        ' Deleted users are left out. With False the administrator is hidden too.
        Assert.Equal({"clerk"}, objView.Cast(Of DataRowView)().Select(Function(r) CStr(r("LoginName"))))
        UserManagement.GetUsersList(objView, True, objError)
        Assert.Equal("", objError.Message)
        ' With True the administrator appears ahead of clerk.
        Assert.Equal({"admin", "clerk"}, objView.Cast(Of DataRowView)().Select(Function(r) CStr(r("LoginName"))))
    End Sub

    <Fact>
    Public Sub GetUsersListForWeb_GivesARowPerCompanyAndPermissionAndForWeb1ARowPerCompany()
        TestDatabase.CreateUpgraded()
        Dim objError As New ErrorObj, objView As DataView = Nothing
        Add(NewUser("clerk", {1}, {3, 85}))
        UserManagement.GetUsersListForWeb(objView, False, objError)
        Assert.Equal("", objError.Message)
        ' Gives one row for each company and permission pair. The order is not fixed, so the rows
        ' are sorted.
        Assert.Equal({"clerk:1:3", "clerk:1:85"}, objView.Cast(Of DataRowView)().Select(Function(r) r("LoginName") & ":" & r("CompanyId") & ":" & r("PermissionId")).OrderBy(Function(s) s))
        ' The administrator (AccessI) is listed only when asked for.
        UserManagement.GetUsersListForWeb1(objView, False, objError)
        Assert.Equal({"clerk:1"}, objView.Cast(Of DataRowView)().Select(Function(r) r("LoginName") & ":" & r("CompanyId")))
        UserManagement.GetUsersListForWeb1(objView, True, objError)
        Assert.Equal("", objError.Message)
        ' The administrator's row has no company, shown as nothing after the colon.
        Assert.Equal({"admin:", "clerk:1"}, objView.Cast(Of DataRowView)().Select(Function(r) r("LoginName") & ":" & r("CompanyId")))
    End Sub

    <Fact>
    Public Sub GetUsersPermissionsForWeb_ListsTheUsersPermissionsInOrder()
        TestDatabase.CreateUpgraded()
        Dim objError As New ErrorObj, objView As DataView = Nothing
        Dim UserId = Add(NewUser("clerk", {1}, {85, 3}))
        UserManagement.GetUsersPermissionsForWeb(objView, objError, CStr(UserId))
        Assert.Equal("", objError.Message)
        ' Ids entered as 85, 3 come back ordered 3, 85.
        Assert.Equal({"clerk:3", "clerk:85"}, objView.Cast(Of DataRowView)().Select(Function(r) r("LoginName") & ":" & r("PermissionId")))
    End Sub

    <Fact>
    Public Sub ChangePassword_LetsTheUserLogInWithTheNewPasswordOnly()
        TestDatabase.CreateUpgraded()
        Dim objError As New ErrorObj
        UserManagement.ChangePassword(1, "s3cret", objError)
        Assert.Equal("", objError.Message)
        Assert.Equal(0, Login("admin", "admin").UserId)
        Assert.Equal(1, Login("admin", "s3cret").UserId)
    End Sub

    <Fact>
    Public Sub ValidateUser_RejectsMissingOrLongNamesAndPasswordsSpecialCharactersAndTakenNames()
        TestDatabase.CreateUpgraded()
        ' ValidateUser returns the message text, or "" for a valid user.
        Dim Check = Function(Name As String, Password As String, UserId As Integer) UserManagement.ValidateUser(New User With {.Login = Name, .Password = Password, .UserId = UserId})
        ' A name of only spaces counts as missing.
        Assert.Equal("Please enter Login Name.", Check("  ", "pw", 0))
        Assert.Equal("Please enter Password.", Check("clerk", "", 0))
        ' 51 characters are rejected, while 50 are accepted further down.
        Assert.Equal("Please enter Login Name with less than 50 characters.", Check(New String("a"c, 51), "pw", 0))
        Assert.Equal("Please enter Password with less than 50 characters.", Check("clerk", New String("p"c, 51), 0))
        Assert.Equal("Special characters are not allowed. [  ] ' ! @ % #", Check("o'neil", "pw", 0))
        ' The taken-name check ignores surrounding spaces and letter case.
        Assert.Equal("Login Name already exists", Check(" ADMIN ", "pw", 0))
        ' The same name passes when the UserId is its owner's, as for an update.
        Assert.Equal("", Check("admin", "pw", 1))
        Assert.Equal("", Check(New String("a"c, 50), New String("p"c, 50), 0))

        ' AddUser stores nothing when the user is not valid.
        Dim objError As New ErrorObj
        UserManagement.AddUser(NewUser("admin", {1}, {3}), objError)
        Assert.Equal("Login Name already exists", objError.Message)
        ' Only the administrator's row exists, so AddUser stored nothing.
        Assert.Equal("1", Column("select count(*) from Users"))
    End Sub

#End Region

End Class
