-- eTimeTrackLite database at version "eTimeTrackLite 1.0" (SQLite): sqlite3 my.db < eTimeTrackLite.sql
-- The first UserManagement.GetLoginDetails brings it to 6.6 through the library's upgrade steps.
-- Admin login: admin / admin.

CREATE TABLE MasterSettings (
    Version TEXT COLLATE NOCASE NOT NULL,
    IsEmpCodeAndEmpCodeInDeviceIsSame BOOLEAN NOT NULL DEFAULT 0,
    IsFixedShift BOOLEAN NOT NULL DEFAULT 0,
    PunchBeginDuration INTEGER,
    MinDiffBetweenTwoPunch INTEGER
);

CREATE TABLE Permissions (
    PermissionId INTEGER PRIMARY KEY AUTOINCREMENT,
    Permission TEXT COLLATE NOCASE
);

CREATE TABLE Users (
    UserId INTEGER PRIMARY KEY AUTOINCREMENT,
    LoginName TEXT COLLATE NOCASE,
    LoginPassword TEXT COLLATE NOCASE,
    RoleName TEXT COLLATE NOCASE,
    IsAdmin BOOLEAN NOT NULL DEFAULT 0,
    AccessI BOOLEAN NOT NULL DEFAULT 0,
    RecordStatus INTEGER DEFAULT 1
);

CREATE TABLE UserCompanies (
    UserId INTEGER,
    CompanyId INTEGER
);

CREATE TABLE UserPermissions (
    UserId INTEGER,
    PermissionId INTEGER
);

CREATE TABLE Companies (
    CompanyId INTEGER PRIMARY KEY AUTOINCREMENT,
    CompanySName TEXT COLLATE NOCASE,
    CompanyIsVisible BOOLEAN NOT NULL DEFAULT 0,
    CompanyAddress TEXT COLLATE NOCASE
);

CREATE TABLE Departments (
    DepartmentId INTEGER PRIMARY KEY AUTOINCREMENT,
    DepartmentSName TEXT COLLATE NOCASE
);

CREATE TABLE Categories (
    CategoryId INTEGER PRIMARY KEY AUTOINCREMENT,
    CategoryFName TEXT COLLATE NOCASE,
    CategorySName TEXT COLLATE NOCASE,
    ConsiderEarlyPunch BOOLEAN NOT NULL DEFAULT 0,
    ConsiderFirstLastPunch BOOLEAN NOT NULL DEFAULT 0,
    ConsiderLatePunch BOOLEAN NOT NULL DEFAULT 0,
    DeductBreakHours BOOLEAN NOT NULL DEFAULT 0,
    GraceTime INTEGER,
    HalfDayMins INTEGER,
    AbsentDayMins INTEGER,
    MinOT INTEGER,
    SaturdayWeeklyOff BOOLEAN NOT NULL DEFAULT 0,
    OTFormula TEXT COLLATE NOCASE,
    SundayWeeklyOff BOOLEAN NOT NULL DEFAULT 0,
    WhichSaturday TEXT COLLATE NOCASE,
    CalculateHalfDay BOOLEAN NOT NULL DEFAULT 0,
    CalculateAbsentDay BOOLEAN NOT NULL DEFAULT 0,
    TransferHPintoCompOff BOOLEAN NOT NULL DEFAULT 0,
    TransferWOPintoCompOff BOOLEAN NOT NULL DEFAULT 0,
    ForMissedPunch BOOLEAN NOT NULL DEFAULT 0
);

CREATE TABLE Employees (
    EmployeeId INTEGER PRIMARY KEY AUTOINCREMENT,
    EmployeeName TEXT COLLATE NOCASE,
    EmployeeCode TEXT COLLATE NOCASE,
    Gender TEXT COLLATE NOCASE,
    CompanyId INTEGER,
    DepartmentId INTEGER,
    Designation TEXT COLLATE NOCASE,
    CategoryId INTEGER,
    EmployementType TEXT COLLATE NOCASE,
    Status TEXT COLLATE NOCASE,
    DOJ DATETIME,
    DOR DATETIME,
    DOC DATETIME,
    EmployeeCodeInDevice TEXT COLLATE NOCASE,
    StringCode TEXT COLLATE NOCASE,
    NumericCode DOUBLE,
    RecordStatus INTEGER,
    EmployeeRFIDNumber TEXT COLLATE NOCASE,
    EmployeeDevicePassword TEXT COLLATE NOCASE,
    EmployeeDeviceGroup TEXT COLLATE NOCASE,
    Remarks TEXT COLLATE NOCASE,
    DOB DATETIME,
    PermanentAddress TEXT COLLATE NOCASE,
    ContactNo TEXT COLLATE NOCASE
);

CREATE TABLE Devices (
    DeviceId INTEGER PRIMARY KEY AUTOINCREMENT,
    DeviceFName TEXT COLLATE NOCASE,
    DeviceSName TEXT COLLATE NOCASE,
    SerialNumber TEXT COLLATE NOCASE,
    DeviceDirection TEXT COLLATE NOCASE,
    ConnectionType TEXT COLLATE NOCASE,
    IpAddress TEXT COLLATE NOCASE,
    BaudRate TEXT COLLATE NOCASE,
    ComPort TEXT COLLATE NOCASE,
    LastLogDownloadDate DATETIME DEFAULT '1900-01-01 00:00:00'
);

CREATE TABLE DeviceLogs (
    DeviceLogId INTEGER PRIMARY KEY AUTOINCREMENT,
    DownloadDate DATETIME,
    DeviceId DOUBLE,
    UserId TEXT COLLATE NOCASE NOT NULL,
    LogDate DATETIME NOT NULL,
    Direction TEXT COLLATE NOCASE,
    AttDirection TEXT COLLATE NOCASE,
    C1 TEXT COLLATE NOCASE,
    C2 TEXT COLLATE NOCASE,
    C3 TEXT COLLATE NOCASE,
    C4 TEXT COLLATE NOCASE,
    C5 TEXT COLLATE NOCASE,
    C6 TEXT COLLATE NOCASE,
    C7 TEXT COLLATE NOCASE
);

CREATE TABLE AttendanceLogs (
    AttendanceLogId INTEGER PRIMARY KEY AUTOINCREMENT,
    AttendanceDate DATETIME,
    EmployeeId INTEGER,
    InTime DATETIME,
    InDeviceId TEXT COLLATE NOCASE,
    OutTime DATETIME,
    OutDeviceId TEXT COLLATE NOCASE,
    Duration INTEGER,
    LateBy INTEGER,
    EarlyBy INTEGER,
    IsOnLeave INTEGER,
    LeaveType TEXT COLLATE NOCASE,
    LeaveDuration DOUBLE,
    LeaveRemarks TEXT COLLATE NOCASE,
    PunchRecords TEXT COLLATE NOCASE,
    ShiftId INTEGER,
    Status TEXT COLLATE NOCASE,
    StatusCode TEXT COLLATE NOCASE,
    P1Status TEXT COLLATE NOCASE,
    P2Status TEXT COLLATE NOCASE,
    P3Status TEXT COLLATE NOCASE,
    IsonSpecialOff INTEGER,
    SpecialOffType TEXT COLLATE NOCASE,
    SpecialOffRemark TEXT COLLATE NOCASE,
    SpecialOffDuration INTEGER,
    OverTime INTEGER,
    OverTimeE INTEGER,
    Holiday INTEGER,
    WeeklyOff INTEGER,
    Absent DOUBLE,
    Present DOUBLE,
    MissedOutPunch INTEGER
);

CREATE TABLE Shifts (
    ShiftId INTEGER PRIMARY KEY AUTOINCREMENT,
    ShiftFName TEXT COLLATE NOCASE,
    ShiftSName TEXT COLLATE NOCASE,
    BeginTime TEXT COLLATE NOCASE,
    EndTime TEXT COLLATE NOCASE,
    Break1 BOOLEAN NOT NULL DEFAULT 0,
    Break2 BOOLEAN NOT NULL DEFAULT 0,
    Break1BeginTime TEXT COLLATE NOCASE,
    Break1EndTime TEXT COLLATE NOCASE,
    Break2BeginTime TEXT COLLATE NOCASE,
    Break2EndTime TEXT COLLATE NOCASE,
    Break1Duration INTEGER,
    Break2Duration INTEGER,
    ShiftDuration INTEGER,
    ShiftType TEXT COLLATE NOCASE,
    RecordStatus INTEGER
);

CREATE TABLE Holidays (
    HolidayDate DATETIME,
    CompanyId INTEGER
);

CREATE TABLE LeaveTypes (
    LeaveTypeId INTEGER PRIMARY KEY AUTOINCREMENT,
    LeaveTypeSName TEXT COLLATE NOCASE
);

CREATE TABLE LeaveEntries (
    EmployeeId INTEGER,
    LeaveTypeId INTEGER,
    LeaveStatus TEXT COLLATE NOCASE,
    FromDate DATETIME,
    ToDate DATETIME,
    Remarks TEXT COLLATE NOCASE,
    IsApproved BOOLEAN NOT NULL DEFAULT 0,
    ApprovedBy TEXT COLLATE NOCASE
);

CREATE TABLE SpecialEntries (
    EmployeeId INTEGER,
    FromDate DATETIME,
    ToDate DATETIME,
    SpecialType TEXT COLLATE NOCASE,
    SpecialEntryStatus TEXT COLLATE NOCASE,
    Duration INTEGER,
    IsApproved BOOLEAN NOT NULL DEFAULT 0,
    ApprovedBy TEXT COLLATE NOCASE,
    Remarks TEXT COLLATE NOCASE,
    BeginTime TEXT COLLATE NOCASE,
    EndTime TEXT COLLATE NOCASE
);

CREATE TABLE ExtraHourShift (
    Remarks TEXT COLLATE NOCASE
);

CREATE TABLE EmployeeShift (
    EmployeeId INTEGER,
    ShiftId INTEGER,
    FromDate DATETIME,
    ToDate DATETIME
);

CREATE TABLE CompanyDepartmentShifts (
    DepartmentId INTEGER,
    ShiftId INTEGER,
    FromDate DATETIME,
    ToDate DATETIME,
    CompanyId INTEGER
);

CREATE TABLE ShiftCalendarShifts (
    ShiftCalendarId INTEGER,
    ShiftDate DATETIME,
    ShiftId INTEGER
);

CREATE TABLE EmployeesBio (
    EmployeeId INTEGER,
    BioType TEXT COLLATE NOCASE,
    BioVersion TEXT COLLATE NOCASE,
    BioId INTEGER,
    Bio TEXT COLLATE NOCASE
);

CREATE TABLE DeviceConnectivityLogs (
    StatusDateTime DATETIME,
    DeviceId INTEGER,
    Status TEXT COLLATE NOCASE,
    ConnectedFrom TEXT COLLATE NOCASE
);

CREATE TABLE ReportCustom (
    ReportName TEXT COLLATE NOCASE,
    ReportFieldDisplayName TEXT COLLATE NOCASE,
    ReportFieldValueName TEXT COLLATE NOCASE,
    FieldOrder INTEGER
);

INSERT INTO MasterSettings (Version, IsEmpCodeAndEmpCodeInDeviceIsSame, IsFixedShift, PunchBeginDuration, MinDiffBetweenTwoPunch)
VALUES ('eTimeTrackLite 1.0', 0, -1, 0, 0);

INSERT INTO Permissions (PermissionId, Permission) VALUES (1, 'Edit Extra Hour Shifts');

INSERT INTO Users (UserId, LoginName, LoginPassword, RoleName, IsAdmin, AccessI, RecordStatus)
VALUES (1, 'admin', 'admin', 'Administrator', -1, -1, 1);

INSERT INTO Companies (CompanyId, CompanySName, CompanyIsVisible, CompanyAddress) VALUES (1, 'Default', -1, '');

INSERT INTO Departments (DepartmentId, DepartmentSName) VALUES (1, 'Default');

INSERT INTO Categories (CategoryId, CategoryFName, CategorySName, ConsiderEarlyPunch, ConsiderFirstLastPunch, ConsiderLatePunch,
    DeductBreakHours, GraceTime, HalfDayMins, AbsentDayMins, MinOT, SaturdayWeeklyOff, OTFormula, SundayWeeklyOff, WhichSaturday,
    CalculateHalfDay, CalculateAbsentDay, TransferHPintoCompOff, TransferWOPintoCompOff, ForMissedPunch)
VALUES (1, 'Default', 'Default', 0, -1, 0, 0, 0, 0, 0, 0, 0, 'OT Not Applicable', -1, '', 0, 0, 0, 0, 0);

INSERT INTO Devices (DeviceId, DeviceFName, DeviceSName, SerialNumber, DeviceDirection, ConnectionType, IpAddress, BaudRate, ComPort, LastLogDownloadDate)
VALUES (1, 'Manual Entry(Attendance)', 'ME(Attendance)', '', 'inout', 'Tcp/IP', '', '', '', '1900-01-01 00:00:00');
INSERT INTO Devices (DeviceId, DeviceFName, DeviceSName, SerialNumber, DeviceDirection, ConnectionType, IpAddress, BaudRate, ComPort, LastLogDownloadDate)
VALUES (2, 'Manual Entry(Canteen)', 'ME(Canteen)', '', 'inout', 'Tcp/IP', '', '', '', '1900-01-01 00:00:00');

INSERT INTO Shifts (ShiftId, ShiftFName, ShiftSName, BeginTime, EndTime, Break1, Break2, Break1BeginTime, Break1EndTime,
    Break2BeginTime, Break2EndTime, Break1Duration, Break2Duration, ShiftDuration, ShiftType, RecordStatus)
VALUES (1, 'Weekly Off', 'WO', '00:00', '00:00', 0, 0, '00:00', '00:00', '00:00', '00:00', 0, 0, 0, '', 1);
INSERT INTO Shifts (ShiftId, ShiftFName, ShiftSName, BeginTime, EndTime, Break1, Break2, Break1BeginTime, Break1EndTime,
    Break2BeginTime, Break2EndTime, Break1Duration, Break2Duration, ShiftDuration, ShiftType, RecordStatus)
VALUES (2, 'General Shift', 'GS', '09:00', '18:00', 0, 0, '00:00', '00:00', '00:00', '00:00', 0, 0, 540, '', 1);
INSERT INTO Shifts (ShiftId, ShiftFName, ShiftSName, BeginTime, EndTime, Break1, Break2, Break1BeginTime, Break1EndTime,
    Break2BeginTime, Break2EndTime, Break1Duration, Break2Duration, ShiftDuration, ShiftType, RecordStatus)
VALUES (3, 'No Shift', 'NS', '00:00', '00:00', 0, 0, '00:00', '00:00', '00:00', '00:00', 0, 0, 0, '', 1);
INSERT INTO Shifts (ShiftId, ShiftFName, ShiftSName, BeginTime, EndTime, Break1, Break2, Break1BeginTime, Break1EndTime,
    Break2BeginTime, Break2EndTime, Break1Duration, Break2Duration, ShiftDuration, ShiftType, RecordStatus)
VALUES (4, 'Reserved', 'RS', '00:00', '00:00', 0, 0, '00:00', '00:00', '00:00', '00:00', 0, 0, 0, '', 1);
