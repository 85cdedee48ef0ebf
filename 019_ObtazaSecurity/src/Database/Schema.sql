-- Obtaza Security database (SQL Server): the tables that the Persistent* classes of 019_ObtazaSecurity and
-- 013_ObtazaWindowsForms read and write, with the columns, sizes and keys those classes use, and the built-in
-- administrator (user, login, role, menu rights) so that a new database has someone to manage.
-- Procedures.sql holds the stored procedures.

CREATE TABLE [dbo].[SysUser] (
    [SysUserId] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Username] varchar(30) NOT NULL,
    [FirstName] varchar(50) NOT NULL,
    [LastName] varchar(50) NOT NULL,
    [MiddleName] varchar(50) NULL,
    [ShortName] varchar(20) NULL,
    [DisplayName] varchar(50) NULL,
    [Description] varchar(100) NULL,
    [Gender] varchar(1) NULL,
    [PhoneNo] varchar(30) NULL,
    [MobileNo] varchar(30) NULL,
    [FaxNo] varchar(30) NULL,
    [WebUrl] varchar(100) NULL,
    [EmailAddress] varchar(60) NULL,
    [JobTitle] varchar(60) NULL,
    [Department] varchar(50) NULL,
    [CompanyName] varchar(50) NULL,
    [ManagerId] int NULL,
    [DateCreated] datetime NULL,
    [CreatedBy] varchar(30) NULL,
    [DateModified] datetime NULL,
    [ModifiedBy] varchar(30) NULL,
    [Notes] varchar(100) NULL,
    [SysNotes] varchar(100) NULL
);

-- One login per user: SysUserID is the user's key.
CREATE TABLE [dbo].[SysLogin] (
    [SysUserID] bigint NOT NULL PRIMARY KEY,
    [LoginName] varchar(30) NOT NULL,
    [Password] varchar(50) NULL,
    [PinNo] varchar(15) NULL,
    [Disabled] bit NOT NULL,
    [LoggedIn] bit NOT NULL,
    [WorkStationName] varchar(50) NULL,
    [BuiltIn] bit NOT NULL,
    [DateLoggedIn] datetime NULL,
    [DateLoggedOut] datetime NULL,
    [AllowPasswordChange] bit NOT NULL,
    [PasswordNeverExpires] bit NOT NULL,
    [ChangePasswordOnNextLogon] bit NOT NULL,
    [DatePasswordChanged] datetime NULL,
    [PasswordRenewAfter] int NOT NULL,
    [AccountExpiryDate] datetime NULL,
    [DateLastModified] datetime NULL,
    [ModifiedBy] varchar(30) NULL,
    [DateCreated] datetime NOT NULL,
    [Notes] varchar(255) NOT NULL,
    [SysNotes] varchar(255) NULL,
    [RecordTimeStamp] datetime NULL
);

CREATE TABLE [dbo].[SysRole] (
    [SysRoleID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [RoleName] varchar(30) NOT NULL,
    [Description] varchar(100) NOT NULL,
    [BuiltIn] bit NOT NULL,
    [Enabled] bit NOT NULL,
    [DateCreated] datetime NOT NULL,
    [CreatedBy] varchar(30) NOT NULL,
    [RecordTimeStamp] datetime NULL
);

CREATE TABLE [dbo].[SysUserRole] (
    [SysUserID] int NOT NULL,
    [SysRoleID] int NOT NULL,
    [BuiltIn] bit NOT NULL,
    [DateAdded] datetime NOT NULL,
    [LoginName] varchar(30) NOT NULL,
    [RecordTimeStamp] datetime NULL,
    CONSTRAINT [PK_SysUserRole] PRIMARY KEY ([SysUserID], [SysRoleID])
);

CREATE TABLE [dbo].[SysMenuGroup] (
    [SysMenuGroupNo] int NOT NULL PRIMARY KEY,
    [MenuName] varchar(30) NULL,
    [MenuText] varchar(50) NOT NULL,
    [ToolTipText] varchar(100) NULL,
    [OrderNo] int NULL,
    [ImageIndex] int NULL
);

CREATE TABLE [dbo].[SysMenuGroupItem] (
    [SysMenuGroupNo] int NOT NULL,
    [SysMenuGroupItemNo] int NOT NULL,
    [MenuName] varchar(30) NULL,
    [MenuText] varchar(50) NOT NULL,
    [ToolTipText] varchar(100) NOT NULL,
    [OrderNo] int NULL,
    [MenuLevel] int NULL,
    [ImageIndex] int NULL,
    CONSTRAINT [PK_SysMenuGroupItem] PRIMARY KEY ([SysMenuGroupNo], [SysMenuGroupItemNo])
);

CREATE TABLE [dbo].[SysRoleMenuGroup] (
    [SysRoleId] int NOT NULL,
    [SysMenuGroupNo] int NOT NULL,
    [AddedBy] varchar(30) NOT NULL,
    [DateAdded] datetime NOT NULL,
    CONSTRAINT [PK_SysRoleMenuGroup] PRIMARY KEY ([SysRoleId], [SysMenuGroupNo])
);

CREATE TABLE [dbo].[SysRoleMenuGroupItem] (
    [SysRoleId] int NOT NULL,
    [SysMenuGroupNo] int NOT NULL,
    [SysMenuGroupItemNo] int NOT NULL,
    [AddedBy] varchar(30) NULL,
    [DateAdded] datetime NULL,
    CONSTRAINT [PK_SysRoleMenuGroupItem] PRIMARY KEY ([SysRoleId], [SysMenuGroupNo], [SysMenuGroupItemNo])
);

-- The older form of the role's menu rights, still read by PersistentSysRoleMenuItemCollection.
CREATE TABLE [dbo].[SysRoleMenuItem] (
    [SysRoleId] int NOT NULL,
    [SysMenuGroupNo] int NOT NULL,
    [SysMenuItemNo] int NOT NULL,
    [AddedBy] varchar(30) NULL,
    [DateAdded] datetime NULL,
    CONSTRAINT [PK_SysRoleMenuItem] PRIMARY KEY ([SysRoleId], [SysMenuGroupNo], [SysMenuItemNo])
);

CREATE TABLE [dbo].[SysCompany] (
    [SysCompanyID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CompanyName] varchar(50) NOT NULL,
    [Password] varchar(30) NULL,
    [IsEnabled] bit NULL,
    [IsConfigured] bit NULL,
    [AddressLine1] varchar(50) NULL,
    [AddressLine2] varchar(50) NULL,
    [AddressLine3] varchar(50) NULL,
    [AddressLine4] varchar(50) NULL,
    [PhoneNo] varchar(50) NULL,
    [FaxNo] varchar(50) NULL,
    [Email] varchar(50) NULL,
    [WebUrl] varchar(50) NULL,
    [RecordTimeStamp] datetime NULL
);

CREATE TABLE [dbo].[SysInfo] (
    [SystemId] int NOT NULL PRIMARY KEY,
    [ProductName] varchar(50) NULL,
    [RegisteredCompanyName] varchar(50) NULL,
    [RegisteredUserName] varchar(30) NULL,
    [ProductDescription] varchar(255) NULL,
    [MinorVersion] int NULL,
    [MajorVersion] int NULL,
    [BuildVersion] int NULL,
    [DateLastUpdated] datetime NULL,
    [ErrorReporting] bit NULL,
    [SupportEmailAddress] varchar(50) NULL,
    [IsOffline] bit NULL,
    [Message] varchar(255) NULL,
    [InstanceCounter] int NULL,
    [Notes] varchar(50) NULL
);

CREATE TABLE [dbo].[AvMailService] (
    [MailServiceID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ServiceName] varchar(50) NOT NULL,
    [DomainName] varchar(50) NULL,
    [ServerName] varchar(50) NOT NULL,
    [UseNetworkCredential] bit NULL,
    [UserName] varchar(30) NULL,
    [Password] varchar(100) NULL,
    [PortNumber] int NULL,
    [DeliveryMethod] int NULL,
    [PickUpLocation] varchar(200) NULL,
    [SSLEnabled] bit NULL,
    [IsEnabled] bit NULL,
    [FromAddress] varchar(300) NULL,
    [ToAddresss] varchar(300) NULL,
    [CcAddress] varchar(300) NULL,
    [SubjectTemplate] varchar(200) NULL,
    [BodyTemplate] varchar(max) NULL,
    [IsHtmlBody] bit NULL,
    [LoginName] varchar(30) NULL,
    [RecordTimeStamp] datetime NULL
);

CREATE TABLE [dbo].[SysProgram] (
    [SysProgramID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SysProgramName] varchar(30) NULL,
    [ProgramDescription] varchar(200) NULL,
    [ExecutablePath] varchar(200) NULL,
    [LogDir] varchar(250) NULL,
    [ScheduleInfo] varchar(100) NULL,
    [LastRunTime] datetime NULL,
    [LastRunStatus] varchar(50) NULL,
    [NextRunTime] datetime NULL,
    [Creator] varchar(15) NULL,
    [IsErrorReporting] bit NULL,
    [IsConfigured] bit NULL,
    [Message] varchar(255) NULL,
    [RecordTimeStamp] datetime NULL
);

CREATE TABLE [dbo].[SysFieldSetting] (
    [SysFieldSettingID] bigint NOT NULL PRIMARY KEY,
    [TableName] varchar(30) NOT NULL,
    [FieldName] varchar(30) NOT NULL,
    [UserLabel] varchar(50) NOT NULL,
    [PreferredWidth] int NOT NULL,
    [VisibleIndex] int NOT NULL,
    [RecordTimeStamp] datetime NOT NULL
);

-- The error entries that BaseForm.HandleError saves (with a picture of the screen).
CREATE TABLE [dbo].[SysEventEntry] (
    [SysEventEntryID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [EventDate] datetime NOT NULL,
    [EventType] int NOT NULL,
    [Source] varchar(100) NULL,
    [ProcessName] varchar(100) NULL,
    [ComputerName] varchar(50) NULL,
    [UserName] varchar(50) NULL,
    [Description] varchar(max) NULL,
    [TechnicalInfo] varchar(max) NULL,
    [ScreenState] varbinary(max) NULL
);
GO

-- The built-in administrator. The login has no password yet (as a new login has) and must choose one.
INSERT INTO [dbo].[SysUser] ([Username], [FirstName], [LastName], [DisplayName], [Description], [DateCreated], [CreatedBy], [DateModified], [ModifiedBy], [Notes])
VALUES ('admin', 'System', 'Administrator', 'Administrator', 'Built-in administrator', GETDATE(), 'admin', GETDATE(), 'admin', 'Built-in account');

INSERT INTO [dbo].[SysLogin] ([SysUserID], [LoginName], [Password], [PinNo], [Disabled], [LoggedIn], [BuiltIn], [AllowPasswordChange], [PasswordNeverExpires], [ChangePasswordOnNextLogon], [PasswordRenewAfter], [DateLastModified], [ModifiedBy], [DateCreated], [Notes], [RecordTimeStamp])
VALUES (1, 'admin', '', '', 0, 0, 1, 1, 1, 1, 0, GETDATE(), 'admin', GETDATE(), 'Built-in administrator login', GETDATE());

INSERT INTO [dbo].[SysRole] ([RoleName], [Description], [BuiltIn], [Enabled], [DateCreated], [CreatedBy], [RecordTimeStamp])
VALUES ('Administrators', 'Manage users, roles and menu rights', 1, 1, GETDATE(), 'admin', GETDATE());

INSERT INTO [dbo].[SysRole] ([RoleName], [Description], [BuiltIn], [Enabled], [DateCreated], [CreatedBy], [RecordTimeStamp])
VALUES ('Users', 'Everyday users', 0, 1, GETDATE(), 'admin', GETDATE());

INSERT INTO [dbo].[SysUserRole] ([SysUserID], [SysRoleID], [BuiltIn], [DateAdded], [LoginName], [RecordTimeStamp])
VALUES (1, 1, 1, GETDATE(), 'admin', GETDATE());

INSERT INTO [dbo].[SysMenuGroup] ([SysMenuGroupNo], [MenuName], [MenuText], [ToolTipText], [OrderNo], [ImageIndex])
VALUES (1, 'mnuAdministration', 'Administration', 'Users, roles and menu rights', 1, 0);

INSERT INTO [dbo].[SysMenuGroup] ([SysMenuGroupNo], [MenuName], [MenuText], [ToolTipText], [OrderNo], [ImageIndex])
VALUES (2, 'mnuTools', 'Tools', 'Queries, log files and mail', 2, 0);

-- The menu-rights form looks an item up by its number across all groups, so each item's number
-- differs from every other item's (group n holds items n01, n02 ...).
INSERT INTO [dbo].[SysMenuGroupItem] ([SysMenuGroupNo], [SysMenuGroupItemNo], [MenuName], [MenuText], [ToolTipText], [OrderNo], [MenuLevel], [ImageIndex])
VALUES (1, 101, 'mnuUsers', 'Users', 'Add and change users', 1, 1, 0);

INSERT INTO [dbo].[SysMenuGroupItem] ([SysMenuGroupNo], [SysMenuGroupItemNo], [MenuName], [MenuText], [ToolTipText], [OrderNo], [MenuLevel], [ImageIndex])
VALUES (1, 102, 'mnuMenuRights', 'Menu rights', 'Menus each role may use', 2, 1, 0);

INSERT INTO [dbo].[SysMenuGroupItem] ([SysMenuGroupNo], [SysMenuGroupItemNo], [MenuName], [MenuText], [ToolTipText], [OrderNo], [MenuLevel], [ImageIndex])
VALUES (1, 103, 'mnuLoggedInUsers', 'Logged-in users', 'Who is logged in', 3, 1, 0);

INSERT INTO [dbo].[SysMenuGroupItem] ([SysMenuGroupNo], [SysMenuGroupItemNo], [MenuName], [MenuText], [ToolTipText], [OrderNo], [MenuLevel], [ImageIndex])
VALUES (2, 201, 'mnuQueryBuilder', 'Query builder', 'Find records', 1, 1, 0);

INSERT INTO [dbo].[SysMenuGroupItem] ([SysMenuGroupNo], [SysMenuGroupItemNo], [MenuName], [MenuText], [ToolTipText], [OrderNo], [MenuLevel], [ImageIndex])
VALUES (2, 202, 'mnuLogFiles', 'Log files', 'Browse the log files', 2, 1, 0);

INSERT INTO [dbo].[SysMenuGroupItem] ([SysMenuGroupNo], [SysMenuGroupItemNo], [MenuName], [MenuText], [ToolTipText], [OrderNo], [MenuLevel], [ImageIndex])
VALUES (2, 203, 'mnuMailServer', 'Mail server', 'Test the mail server settings', 3, 1, 0);

INSERT INTO [dbo].[SysRoleMenuGroup] ([SysRoleId], [SysMenuGroupNo], [AddedBy], [DateAdded])
SELECT 1, [SysMenuGroupNo], 'admin', GETDATE() FROM [dbo].[SysMenuGroup];

INSERT INTO [dbo].[SysRoleMenuGroupItem] ([SysRoleId], [SysMenuGroupNo], [SysMenuGroupItemNo], [AddedBy], [DateAdded])
SELECT 1, [SysMenuGroupNo], [SysMenuGroupItemNo], 'admin', GETDATE() FROM [dbo].[SysMenuGroupItem];
GO
