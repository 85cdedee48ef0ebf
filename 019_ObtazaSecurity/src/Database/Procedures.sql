-- Obtaza Security database (SQL Server): the stored procedures that the Persistent* classes and the
-- collections of 019_ObtazaSecurity and 013_ObtazaWindowsForms call. Parameters carry the column names.
-- <table>_Insert returns the new identity (SCOPE_IDENTITY) where the table has one; _Update sets every column
-- but the key and RecordTimeStamp.

CREATE PROCEDURE [dbo].[sysuser_Insert]
    @Username varchar(30),
    @FirstName varchar(50),
    @LastName varchar(50),
    @MiddleName varchar(50),
    @ShortName varchar(20),
    @DisplayName varchar(50),
    @Description varchar(100),
    @Gender varchar(1),
    @PhoneNo varchar(30),
    @MobileNo varchar(30),
    @FaxNo varchar(30),
    @WebUrl varchar(100),
    @EmailAddress varchar(60),
    @JobTitle varchar(60),
    @Department varchar(50),
    @CompanyName varchar(50),
    @ManagerId int,
    @DateCreated datetime,
    @CreatedBy varchar(30),
    @DateModified datetime,
    @ModifiedBy varchar(30),
    @Notes varchar(100),
    @SysNotes varchar(100)
AS
BEGIN
    INSERT INTO [dbo].[SysUser] ([Username], [FirstName], [LastName], [MiddleName], [ShortName], [DisplayName], [Description], [Gender], [PhoneNo], [MobileNo], [FaxNo], [WebUrl], [EmailAddress], [JobTitle], [Department], [CompanyName], [ManagerId], [DateCreated], [CreatedBy], [DateModified], [ModifiedBy], [Notes], [SysNotes])
    VALUES (@Username, @FirstName, @LastName, @MiddleName, @ShortName, @DisplayName, @Description, @Gender, @PhoneNo, @MobileNo, @FaxNo, @WebUrl, @EmailAddress, @JobTitle, @Department, @CompanyName, @ManagerId, @DateCreated, @CreatedBy, @DateModified, @ModifiedBy, @Notes, @SysNotes);
    RETURN SCOPE_IDENTITY();
END
GO

CREATE PROCEDURE [dbo].[sysuser_Update]
    @SysUserId int,
    @Username varchar(30),
    @FirstName varchar(50),
    @LastName varchar(50),
    @MiddleName varchar(50),
    @ShortName varchar(20),
    @DisplayName varchar(50),
    @Description varchar(100),
    @Gender varchar(1),
    @PhoneNo varchar(30),
    @MobileNo varchar(30),
    @FaxNo varchar(30),
    @WebUrl varchar(100),
    @EmailAddress varchar(60),
    @JobTitle varchar(60),
    @Department varchar(50),
    @CompanyName varchar(50),
    @ManagerId int,
    @DateCreated datetime,
    @CreatedBy varchar(30),
    @DateModified datetime,
    @ModifiedBy varchar(30),
    @Notes varchar(100),
    @SysNotes varchar(100)
AS
BEGIN
    UPDATE [dbo].[SysUser] SET
        [Username] = @Username,
        [FirstName] = @FirstName,
        [LastName] = @LastName,
        [MiddleName] = @MiddleName,
        [ShortName] = @ShortName,
        [DisplayName] = @DisplayName,
        [Description] = @Description,
        [Gender] = @Gender,
        [PhoneNo] = @PhoneNo,
        [MobileNo] = @MobileNo,
        [FaxNo] = @FaxNo,
        [WebUrl] = @WebUrl,
        [EmailAddress] = @EmailAddress,
        [JobTitle] = @JobTitle,
        [Department] = @Department,
        [CompanyName] = @CompanyName,
        [ManagerId] = @ManagerId,
        [DateCreated] = @DateCreated,
        [CreatedBy] = @CreatedBy,
        [DateModified] = @DateModified,
        [ModifiedBy] = @ModifiedBy,
        [Notes] = @Notes,
        [SysNotes] = @SysNotes
    WHERE [SysUserId] = @SysUserId;
END
GO

CREATE PROCEDURE [dbo].[sysuser_DeleteByDbKey]
    @SysUserId int
AS
BEGIN
    DELETE FROM [dbo].[SysUser] WHERE [SysUserId] = @SysUserId;
END
GO

CREATE PROCEDURE [dbo].[sysuser_SelectAll]
AS
BEGIN
    SELECT * FROM [dbo].[SysUser];
END
GO

CREATE PROCEDURE [dbo].[sysuser_SelectByDbKey]
    @SysUserId int
AS
BEGIN
    SELECT * FROM [dbo].[SysUser] WHERE [SysUserId] = @SysUserId;
END
GO

CREATE PROCEDURE [dbo].[syslogin_Insert]
    @SysUserID bigint,
    @LoginName varchar(30),
    @Password varchar(50),
    @PinNo varchar(15),
    @Disabled bit,
    @LoggedIn bit,
    @WorkStationName varchar(50),
    @BuiltIn bit,
    @DateLoggedIn datetime,
    @DateLoggedOut datetime,
    @AllowPasswordChange bit,
    @PasswordNeverExpires bit,
    @ChangePasswordOnNextLogon bit,
    @DatePasswordChanged datetime,
    @PasswordRenewAfter int,
    @AccountExpiryDate datetime,
    @DateLastModified datetime,
    @ModifiedBy varchar(30),
    @DateCreated datetime,
    @Notes varchar(255),
    @SysNotes varchar(255),
    @RecordTimeStamp datetime
AS
BEGIN
    INSERT INTO [dbo].[SysLogin] ([SysUserID], [LoginName], [Password], [PinNo], [Disabled], [LoggedIn], [WorkStationName], [BuiltIn], [DateLoggedIn], [DateLoggedOut], [AllowPasswordChange], [PasswordNeverExpires], [ChangePasswordOnNextLogon], [DatePasswordChanged], [PasswordRenewAfter], [AccountExpiryDate], [DateLastModified], [ModifiedBy], [DateCreated], [Notes], [SysNotes], [RecordTimeStamp])
    VALUES (@SysUserID, @LoginName, @Password, @PinNo, @Disabled, @LoggedIn, @WorkStationName, @BuiltIn, @DateLoggedIn, @DateLoggedOut, @AllowPasswordChange, @PasswordNeverExpires, @ChangePasswordOnNextLogon, @DatePasswordChanged, @PasswordRenewAfter, @AccountExpiryDate, @DateLastModified, @ModifiedBy, @DateCreated, @Notes, @SysNotes, @RecordTimeStamp);
END
GO

CREATE PROCEDURE [dbo].[syslogin_Update]
    @SysUserID bigint,
    @LoginName varchar(30),
    @Password varchar(50),
    @PinNo varchar(15),
    @Disabled bit,
    @LoggedIn bit,
    @WorkStationName varchar(50),
    @BuiltIn bit,
    @DateLoggedIn datetime,
    @DateLoggedOut datetime,
    @AllowPasswordChange bit,
    @PasswordNeverExpires bit,
    @ChangePasswordOnNextLogon bit,
    @DatePasswordChanged datetime,
    @PasswordRenewAfter int,
    @AccountExpiryDate datetime,
    @DateLastModified datetime,
    @ModifiedBy varchar(30),
    @DateCreated datetime,
    @Notes varchar(255),
    @SysNotes varchar(255)
AS
BEGIN
    UPDATE [dbo].[SysLogin] SET
        [LoginName] = @LoginName,
        [Password] = @Password,
        [PinNo] = @PinNo,
        [Disabled] = @Disabled,
        [LoggedIn] = @LoggedIn,
        [WorkStationName] = @WorkStationName,
        [BuiltIn] = @BuiltIn,
        [DateLoggedIn] = @DateLoggedIn,
        [DateLoggedOut] = @DateLoggedOut,
        [AllowPasswordChange] = @AllowPasswordChange,
        [PasswordNeverExpires] = @PasswordNeverExpires,
        [ChangePasswordOnNextLogon] = @ChangePasswordOnNextLogon,
        [DatePasswordChanged] = @DatePasswordChanged,
        [PasswordRenewAfter] = @PasswordRenewAfter,
        [AccountExpiryDate] = @AccountExpiryDate,
        [DateLastModified] = @DateLastModified,
        [ModifiedBy] = @ModifiedBy,
        [DateCreated] = @DateCreated,
        [Notes] = @Notes,
        [SysNotes] = @SysNotes
    WHERE [SysUserID] = @SysUserID;
END
GO

CREATE PROCEDURE [dbo].[syslogin_DeleteByDbKey]
    @SysUserID bigint
AS
BEGIN
    DELETE FROM [dbo].[SysLogin] WHERE [SysUserID] = @SysUserID;
END
GO

CREATE PROCEDURE [dbo].[syslogin_SelectAll]
AS
BEGIN
    SELECT * FROM [dbo].[SysLogin];
END
GO

CREATE PROCEDURE [dbo].[syslogin_SelectByDbKey]
    @SysUserID bigint
AS
BEGIN
    SELECT * FROM [dbo].[SysLogin] WHERE [SysUserID] = @SysUserID;
END
GO

CREATE PROCEDURE [dbo].[sysrole_Insert]
    @RoleName varchar(30),
    @Description varchar(100),
    @BuiltIn bit,
    @Enabled bit,
    @DateCreated datetime,
    @CreatedBy varchar(30),
    @RecordTimeStamp datetime
AS
BEGIN
    INSERT INTO [dbo].[SysRole] ([RoleName], [Description], [BuiltIn], [Enabled], [DateCreated], [CreatedBy], [RecordTimeStamp])
    VALUES (@RoleName, @Description, @BuiltIn, @Enabled, @DateCreated, @CreatedBy, @RecordTimeStamp);
    RETURN SCOPE_IDENTITY();
END
GO

CREATE PROCEDURE [dbo].[sysrole_Update]
    @SysRoleID int,
    @RoleName varchar(30),
    @Description varchar(100),
    @BuiltIn bit,
    @Enabled bit,
    @DateCreated datetime,
    @CreatedBy varchar(30)
AS
BEGIN
    UPDATE [dbo].[SysRole] SET
        [RoleName] = @RoleName,
        [Description] = @Description,
        [BuiltIn] = @BuiltIn,
        [Enabled] = @Enabled,
        [DateCreated] = @DateCreated,
        [CreatedBy] = @CreatedBy
    WHERE [SysRoleID] = @SysRoleID;
END
GO

CREATE PROCEDURE [dbo].[sysrole_DeleteByDbKey]
    @SysRoleID int
AS
BEGIN
    DELETE FROM [dbo].[SysRole] WHERE [SysRoleID] = @SysRoleID;
END
GO

CREATE PROCEDURE [dbo].[sysrole_SelectAll]
AS
BEGIN
    SELECT * FROM [dbo].[SysRole];
END
GO

CREATE PROCEDURE [dbo].[sysrole_SelectByDbKey]
    @SysRoleID int
AS
BEGIN
    SELECT * FROM [dbo].[SysRole] WHERE [SysRoleID] = @SysRoleID;
END
GO

CREATE PROCEDURE [dbo].[sysuserrole_Insert]
    @SysUserID int,
    @SysRoleID int,
    @BuiltIn bit,
    @DateAdded datetime,
    @LoginName varchar(30),
    @RecordTimeStamp datetime
AS
BEGIN
    INSERT INTO [dbo].[SysUserRole] ([SysUserID], [SysRoleID], [BuiltIn], [DateAdded], [LoginName], [RecordTimeStamp])
    VALUES (@SysUserID, @SysRoleID, @BuiltIn, @DateAdded, @LoginName, @RecordTimeStamp);
END
GO

CREATE PROCEDURE [dbo].[sysuserrole_Update]
    @SysUserID int,
    @SysRoleID int,
    @BuiltIn bit,
    @DateAdded datetime,
    @LoginName varchar(30)
AS
BEGIN
    UPDATE [dbo].[SysUserRole] SET
        [BuiltIn] = @BuiltIn,
        [DateAdded] = @DateAdded,
        [LoginName] = @LoginName
    WHERE [SysUserID] = @SysUserID AND [SysRoleID] = @SysRoleID;
END
GO

CREATE PROCEDURE [dbo].[sysuserrole_DeleteByDbKey]
    @SysUserID int,
    @SysRoleID int
AS
BEGIN
    DELETE FROM [dbo].[SysUserRole] WHERE [SysUserID] = @SysUserID AND [SysRoleID] = @SysRoleID;
END
GO

CREATE PROCEDURE [dbo].[sysuserrole_SelectAll]
AS
BEGIN
    SELECT * FROM [dbo].[SysUserRole];
END
GO

CREATE PROCEDURE [dbo].[sysuserrole_SelectByDbKey]
    @SysUserID int,
    @SysRoleID int
AS
BEGIN
    SELECT * FROM [dbo].[SysUserRole] WHERE [SysUserID] = @SysUserID AND [SysRoleID] = @SysRoleID;
END
GO

CREATE PROCEDURE [dbo].[sysmenugroup_Insert]
    @SysMenuGroupNo int,
    @MenuName varchar(30),
    @MenuText varchar(50),
    @ToolTipText varchar(100),
    @OrderNo int,
    @ImageIndex int
AS
BEGIN
    INSERT INTO [dbo].[SysMenuGroup] ([SysMenuGroupNo], [MenuName], [MenuText], [ToolTipText], [OrderNo], [ImageIndex])
    VALUES (@SysMenuGroupNo, @MenuName, @MenuText, @ToolTipText, @OrderNo, @ImageIndex);
END
GO

CREATE PROCEDURE [dbo].[sysmenugroup_Update]
    @SysMenuGroupNo int,
    @MenuName varchar(30),
    @MenuText varchar(50),
    @ToolTipText varchar(100),
    @OrderNo int,
    @ImageIndex int
AS
BEGIN
    UPDATE [dbo].[SysMenuGroup] SET
        [MenuName] = @MenuName,
        [MenuText] = @MenuText,
        [ToolTipText] = @ToolTipText,
        [OrderNo] = @OrderNo,
        [ImageIndex] = @ImageIndex
    WHERE [SysMenuGroupNo] = @SysMenuGroupNo;
END
GO

CREATE PROCEDURE [dbo].[sysmenugroup_DeleteByDbKey]
    @SysMenuGroupNo int
AS
BEGIN
    DELETE FROM [dbo].[SysMenuGroup] WHERE [SysMenuGroupNo] = @SysMenuGroupNo;
END
GO

CREATE PROCEDURE [dbo].[sysmenugroup_SelectAll]
AS
BEGIN
    SELECT * FROM [dbo].[SysMenuGroup];
END
GO

CREATE PROCEDURE [dbo].[sysmenugroup_SelectByDbKey]
    @SysMenuGroupNo int
AS
BEGIN
    SELECT * FROM [dbo].[SysMenuGroup] WHERE [SysMenuGroupNo] = @SysMenuGroupNo;
END
GO

CREATE PROCEDURE [dbo].[sysmenugroupitem_Insert]
    @SysMenuGroupNo int,
    @SysMenuGroupItemNo int,
    @MenuName varchar(30),
    @MenuText varchar(50),
    @ToolTipText varchar(100),
    @OrderNo int,
    @MenuLevel int,
    @ImageIndex int
AS
BEGIN
    INSERT INTO [dbo].[SysMenuGroupItem] ([SysMenuGroupNo], [SysMenuGroupItemNo], [MenuName], [MenuText], [ToolTipText], [OrderNo], [MenuLevel], [ImageIndex])
    VALUES (@SysMenuGroupNo, @SysMenuGroupItemNo, @MenuName, @MenuText, @ToolTipText, @OrderNo, @MenuLevel, @ImageIndex);
END
GO

CREATE PROCEDURE [dbo].[sysmenugroupitem_Update]
    @SysMenuGroupNo int,
    @SysMenuGroupItemNo int,
    @MenuName varchar(30),
    @MenuText varchar(50),
    @ToolTipText varchar(100),
    @OrderNo int,
    @MenuLevel int,
    @ImageIndex int
AS
BEGIN
    UPDATE [dbo].[SysMenuGroupItem] SET
        [MenuName] = @MenuName,
        [MenuText] = @MenuText,
        [ToolTipText] = @ToolTipText,
        [OrderNo] = @OrderNo,
        [MenuLevel] = @MenuLevel,
        [ImageIndex] = @ImageIndex
    WHERE [SysMenuGroupNo] = @SysMenuGroupNo AND [SysMenuGroupItemNo] = @SysMenuGroupItemNo;
END
GO

CREATE PROCEDURE [dbo].[sysmenugroupitem_DeleteByDbKey]
    @SysMenuGroupNo int,
    @SysMenuGroupItemNo int
AS
BEGIN
    DELETE FROM [dbo].[SysMenuGroupItem] WHERE [SysMenuGroupNo] = @SysMenuGroupNo AND [SysMenuGroupItemNo] = @SysMenuGroupItemNo;
END
GO

CREATE PROCEDURE [dbo].[sysmenugroupitem_SelectAll]
AS
BEGIN
    SELECT * FROM [dbo].[SysMenuGroupItem];
END
GO

CREATE PROCEDURE [dbo].[sysmenugroupitem_SelectByDbKey]
    @SysMenuGroupNo int,
    @SysMenuGroupItemNo int
AS
BEGIN
    SELECT * FROM [dbo].[SysMenuGroupItem] WHERE [SysMenuGroupNo] = @SysMenuGroupNo AND [SysMenuGroupItemNo] = @SysMenuGroupItemNo;
END
GO

CREATE PROCEDURE [dbo].[sysrolemenugroup_Insert]
    @SysRoleId int,
    @SysMenuGroupNo int,
    @AddedBy varchar(30),
    @DateAdded datetime
AS
BEGIN
    INSERT INTO [dbo].[SysRoleMenuGroup] ([SysRoleId], [SysMenuGroupNo], [AddedBy], [DateAdded])
    VALUES (@SysRoleId, @SysMenuGroupNo, @AddedBy, @DateAdded);
END
GO

CREATE PROCEDURE [dbo].[sysrolemenugroup_Update]
    @SysRoleId int,
    @SysMenuGroupNo int,
    @AddedBy varchar(30),
    @DateAdded datetime
AS
BEGIN
    UPDATE [dbo].[SysRoleMenuGroup] SET
        [AddedBy] = @AddedBy,
        [DateAdded] = @DateAdded
    WHERE [SysRoleId] = @SysRoleId AND [SysMenuGroupNo] = @SysMenuGroupNo;
END
GO

CREATE PROCEDURE [dbo].[sysrolemenugroup_DeleteByDbKey]
    @SysRoleId int,
    @SysMenuGroupNo int
AS
BEGIN
    DELETE FROM [dbo].[SysRoleMenuGroup] WHERE [SysRoleId] = @SysRoleId AND [SysMenuGroupNo] = @SysMenuGroupNo;
END
GO

CREATE PROCEDURE [dbo].[sysrolemenugroup_SelectAll]
AS
BEGIN
    SELECT * FROM [dbo].[SysRoleMenuGroup];
END
GO

CREATE PROCEDURE [dbo].[sysrolemenugroup_SelectByDbKey]
    @SysRoleId int,
    @SysMenuGroupNo int
AS
BEGIN
    SELECT * FROM [dbo].[SysRoleMenuGroup] WHERE [SysRoleId] = @SysRoleId AND [SysMenuGroupNo] = @SysMenuGroupNo;
END
GO

CREATE PROCEDURE [dbo].[sysrolemenugroupitem_Insert]
    @SysRoleId int,
    @SysMenuGroupNo int,
    @SysMenuGroupItemNo int,
    @AddedBy varchar(30),
    @DateAdded datetime
AS
BEGIN
    INSERT INTO [dbo].[SysRoleMenuGroupItem] ([SysRoleId], [SysMenuGroupNo], [SysMenuGroupItemNo], [AddedBy], [DateAdded])
    VALUES (@SysRoleId, @SysMenuGroupNo, @SysMenuGroupItemNo, @AddedBy, @DateAdded);
END
GO

CREATE PROCEDURE [dbo].[sysrolemenugroupitem_Update]
    @SysRoleId int,
    @SysMenuGroupNo int,
    @SysMenuGroupItemNo int,
    @AddedBy varchar(30),
    @DateAdded datetime
AS
BEGIN
    UPDATE [dbo].[SysRoleMenuGroupItem] SET
        [AddedBy] = @AddedBy,
        [DateAdded] = @DateAdded
    WHERE [SysRoleId] = @SysRoleId AND [SysMenuGroupNo] = @SysMenuGroupNo AND [SysMenuGroupItemNo] = @SysMenuGroupItemNo;
END
GO

CREATE PROCEDURE [dbo].[sysrolemenugroupitem_DeleteByDbKey]
    @SysRoleId int,
    @SysMenuGroupNo int,
    @SysMenuGroupItemNo int
AS
BEGIN
    DELETE FROM [dbo].[SysRoleMenuGroupItem] WHERE [SysRoleId] = @SysRoleId AND [SysMenuGroupNo] = @SysMenuGroupNo AND [SysMenuGroupItemNo] = @SysMenuGroupItemNo;
END
GO

CREATE PROCEDURE [dbo].[sysrolemenugroupitem_SelectAll]
AS
BEGIN
    SELECT * FROM [dbo].[SysRoleMenuGroupItem];
END
GO

CREATE PROCEDURE [dbo].[sysrolemenugroupitem_SelectByDbKey]
    @SysRoleId int,
    @SysMenuGroupNo int,
    @SysMenuGroupItemNo int
AS
BEGIN
    SELECT * FROM [dbo].[SysRoleMenuGroupItem] WHERE [SysRoleId] = @SysRoleId AND [SysMenuGroupNo] = @SysMenuGroupNo AND [SysMenuGroupItemNo] = @SysMenuGroupItemNo;
END
GO

CREATE PROCEDURE [dbo].[sysrolemenuitem_SelectAll]
AS
BEGIN
    SELECT * FROM [dbo].[SysRoleMenuItem];
END
GO

CREATE PROCEDURE [dbo].[sysrolemenuitem_SelectByDbKey]
    @SysRoleId int,
    @SysMenuGroupNo int,
    @SysMenuItemNo int
AS
BEGIN
    SELECT * FROM [dbo].[SysRoleMenuItem] WHERE [SysRoleId] = @SysRoleId AND [SysMenuGroupNo] = @SysMenuGroupNo AND [SysMenuItemNo] = @SysMenuItemNo;
END
GO

CREATE PROCEDURE [dbo].[sysrolemenuitem_DeleteByDbKey]
    @SysRoleId int,
    @SysMenuGroupNo int,
    @SysMenuItemNo int
AS
BEGIN
    DELETE FROM [dbo].[SysRoleMenuItem] WHERE [SysRoleId] = @SysRoleId AND [SysMenuGroupNo] = @SysMenuGroupNo AND [SysMenuItemNo] = @SysMenuItemNo;
END
GO

CREATE PROCEDURE [dbo].[syscompany_Insert]
    @CompanyName varchar(50),
    @Password varchar(30),
    @IsEnabled bit,
    @IsConfigured bit,
    @AddressLine1 varchar(50),
    @AddressLine2 varchar(50),
    @AddressLine3 varchar(50),
    @AddressLine4 varchar(50),
    @PhoneNo varchar(50),
    @FaxNo varchar(50),
    @Email varchar(50),
    @WebUrl varchar(50),
    @RecordTimeStamp datetime
AS
BEGIN
    INSERT INTO [dbo].[SysCompany] ([CompanyName], [Password], [IsEnabled], [IsConfigured], [AddressLine1], [AddressLine2], [AddressLine3], [AddressLine4], [PhoneNo], [FaxNo], [Email], [WebUrl], [RecordTimeStamp])
    VALUES (@CompanyName, @Password, @IsEnabled, @IsConfigured, @AddressLine1, @AddressLine2, @AddressLine3, @AddressLine4, @PhoneNo, @FaxNo, @Email, @WebUrl, @RecordTimeStamp);
    RETURN SCOPE_IDENTITY();
END
GO

CREATE PROCEDURE [dbo].[syscompany_Update]
    @SysCompanyID int,
    @CompanyName varchar(50),
    @Password varchar(30),
    @IsEnabled bit,
    @IsConfigured bit,
    @AddressLine1 varchar(50),
    @AddressLine2 varchar(50),
    @AddressLine3 varchar(50),
    @AddressLine4 varchar(50),
    @PhoneNo varchar(50),
    @FaxNo varchar(50),
    @Email varchar(50),
    @WebUrl varchar(50)
AS
BEGIN
    UPDATE [dbo].[SysCompany] SET
        [CompanyName] = @CompanyName,
        [Password] = @Password,
        [IsEnabled] = @IsEnabled,
        [IsConfigured] = @IsConfigured,
        [AddressLine1] = @AddressLine1,
        [AddressLine2] = @AddressLine2,
        [AddressLine3] = @AddressLine3,
        [AddressLine4] = @AddressLine4,
        [PhoneNo] = @PhoneNo,
        [FaxNo] = @FaxNo,
        [Email] = @Email,
        [WebUrl] = @WebUrl
    WHERE [SysCompanyID] = @SysCompanyID;
END
GO

CREATE PROCEDURE [dbo].[syscompany_DeleteByDbKey]
    @SysCompanyID int
AS
BEGIN
    DELETE FROM [dbo].[SysCompany] WHERE [SysCompanyID] = @SysCompanyID;
END
GO

CREATE PROCEDURE [dbo].[syscompany_SelectAll]
AS
BEGIN
    SELECT * FROM [dbo].[SysCompany];
END
GO

CREATE PROCEDURE [dbo].[syscompany_SelectByDbKey]
    @SysCompanyID int
AS
BEGIN
    SELECT * FROM [dbo].[SysCompany] WHERE [SysCompanyID] = @SysCompanyID;
END
GO

CREATE PROCEDURE [dbo].[sysinfo_Insert]
    @SystemId int,
    @ProductName varchar(50),
    @RegisteredCompanyName varchar(50),
    @RegisteredUserName varchar(30),
    @ProductDescription varchar(255),
    @MinorVersion int,
    @MajorVersion int,
    @BuildVersion int,
    @DateLastUpdated datetime,
    @ErrorReporting bit,
    @SupportEmailAddress varchar(50),
    @IsOffline bit,
    @Message varchar(255),
    @InstanceCounter int,
    @Notes varchar(50)
AS
BEGIN
    INSERT INTO [dbo].[SysInfo] ([SystemId], [ProductName], [RegisteredCompanyName], [RegisteredUserName], [ProductDescription], [MinorVersion], [MajorVersion], [BuildVersion], [DateLastUpdated], [ErrorReporting], [SupportEmailAddress], [IsOffline], [Message], [InstanceCounter], [Notes])
    VALUES (@SystemId, @ProductName, @RegisteredCompanyName, @RegisteredUserName, @ProductDescription, @MinorVersion, @MajorVersion, @BuildVersion, @DateLastUpdated, @ErrorReporting, @SupportEmailAddress, @IsOffline, @Message, @InstanceCounter, @Notes);
END
GO

CREATE PROCEDURE [dbo].[sysinfo_Update]
    @SystemId int,
    @ProductName varchar(50),
    @RegisteredCompanyName varchar(50),
    @RegisteredUserName varchar(30),
    @ProductDescription varchar(255),
    @MinorVersion int,
    @MajorVersion int,
    @BuildVersion int,
    @DateLastUpdated datetime,
    @ErrorReporting bit,
    @SupportEmailAddress varchar(50),
    @IsOffline bit,
    @Message varchar(255),
    @InstanceCounter int,
    @Notes varchar(50)
AS
BEGIN
    UPDATE [dbo].[SysInfo] SET
        [ProductName] = @ProductName,
        [RegisteredCompanyName] = @RegisteredCompanyName,
        [RegisteredUserName] = @RegisteredUserName,
        [ProductDescription] = @ProductDescription,
        [MinorVersion] = @MinorVersion,
        [MajorVersion] = @MajorVersion,
        [BuildVersion] = @BuildVersion,
        [DateLastUpdated] = @DateLastUpdated,
        [ErrorReporting] = @ErrorReporting,
        [SupportEmailAddress] = @SupportEmailAddress,
        [IsOffline] = @IsOffline,
        [Message] = @Message,
        [InstanceCounter] = @InstanceCounter,
        [Notes] = @Notes
    WHERE [SystemId] = @SystemId;
END
GO

CREATE PROCEDURE [dbo].[sysinfo_DeleteByDbKey]
    @SystemId int
AS
BEGIN
    DELETE FROM [dbo].[SysInfo] WHERE [SystemId] = @SystemId;
END
GO

CREATE PROCEDURE [dbo].[avmailservice_Insert]
    @ServiceName varchar(50),
    @DomainName varchar(50),
    @ServerName varchar(50),
    @UseNetworkCredential bit,
    @UserName varchar(30),
    @Password varchar(100),
    @PortNumber int,
    @DeliveryMethod int,
    @PickUpLocation varchar(200),
    @SSLEnabled bit,
    @IsEnabled bit,
    @FromAddress varchar(300),
    @ToAddresss varchar(300),
    @CcAddress varchar(300),
    @SubjectTemplate varchar(200),
    @BodyTemplate varchar(max),
    @IsHtmlBody bit,
    @LoginName varchar(30),
    @RecordTimeStamp datetime
AS
BEGIN
    INSERT INTO [dbo].[AvMailService] ([ServiceName], [DomainName], [ServerName], [UseNetworkCredential], [UserName], [Password], [PortNumber], [DeliveryMethod], [PickUpLocation], [SSLEnabled], [IsEnabled], [FromAddress], [ToAddresss], [CcAddress], [SubjectTemplate], [BodyTemplate], [IsHtmlBody], [LoginName], [RecordTimeStamp])
    VALUES (@ServiceName, @DomainName, @ServerName, @UseNetworkCredential, @UserName, @Password, @PortNumber, @DeliveryMethod, @PickUpLocation, @SSLEnabled, @IsEnabled, @FromAddress, @ToAddresss, @CcAddress, @SubjectTemplate, @BodyTemplate, @IsHtmlBody, @LoginName, @RecordTimeStamp);
    RETURN SCOPE_IDENTITY();
END
GO

CREATE PROCEDURE [dbo].[avmailservice_Update]
    @MailServiceID int,
    @ServiceName varchar(50),
    @DomainName varchar(50),
    @ServerName varchar(50),
    @UseNetworkCredential bit,
    @UserName varchar(30),
    @Password varchar(100),
    @PortNumber int,
    @DeliveryMethod int,
    @PickUpLocation varchar(200),
    @SSLEnabled bit,
    @IsEnabled bit,
    @FromAddress varchar(300),
    @ToAddresss varchar(300),
    @CcAddress varchar(300),
    @SubjectTemplate varchar(200),
    @BodyTemplate varchar(max),
    @IsHtmlBody bit,
    @LoginName varchar(30)
AS
BEGIN
    UPDATE [dbo].[AvMailService] SET
        [ServiceName] = @ServiceName,
        [DomainName] = @DomainName,
        [ServerName] = @ServerName,
        [UseNetworkCredential] = @UseNetworkCredential,
        [UserName] = @UserName,
        [Password] = @Password,
        [PortNumber] = @PortNumber,
        [DeliveryMethod] = @DeliveryMethod,
        [PickUpLocation] = @PickUpLocation,
        [SSLEnabled] = @SSLEnabled,
        [IsEnabled] = @IsEnabled,
        [FromAddress] = @FromAddress,
        [ToAddresss] = @ToAddresss,
        [CcAddress] = @CcAddress,
        [SubjectTemplate] = @SubjectTemplate,
        [BodyTemplate] = @BodyTemplate,
        [IsHtmlBody] = @IsHtmlBody,
        [LoginName] = @LoginName
    WHERE [MailServiceID] = @MailServiceID;
END
GO

CREATE PROCEDURE [dbo].[avmailservice_DeleteByDbKey]
    @MailServiceID int
AS
BEGIN
    DELETE FROM [dbo].[AvMailService] WHERE [MailServiceID] = @MailServiceID;
END
GO

CREATE PROCEDURE [dbo].[avmailservice_SelectAll]
AS
BEGIN
    SELECT * FROM [dbo].[AvMailService];
END
GO

CREATE PROCEDURE [dbo].[avmailservice_SelectByDbKey]
    @MailServiceID int
AS
BEGIN
    SELECT * FROM [dbo].[AvMailService] WHERE [MailServiceID] = @MailServiceID;
END
GO

CREATE PROCEDURE [dbo].[sysprogram_Insert]
    @SysProgramName varchar(30),
    @ProgramDescription varchar(200),
    @ExecutablePath varchar(200),
    @LogDir varchar(250),
    @ScheduleInfo varchar(100),
    @LastRunTime datetime,
    @LastRunStatus varchar(50),
    @NextRunTime datetime,
    @Creator varchar(15),
    @IsErrorReporting bit,
    @IsConfigured bit,
    @Message varchar(255),
    @RecordTimeStamp datetime
AS
BEGIN
    INSERT INTO [dbo].[SysProgram] ([SysProgramName], [ProgramDescription], [ExecutablePath], [LogDir], [ScheduleInfo], [LastRunTime], [LastRunStatus], [NextRunTime], [Creator], [IsErrorReporting], [IsConfigured], [Message], [RecordTimeStamp])
    VALUES (@SysProgramName, @ProgramDescription, @ExecutablePath, @LogDir, @ScheduleInfo, @LastRunTime, @LastRunStatus, @NextRunTime, @Creator, @IsErrorReporting, @IsConfigured, @Message, @RecordTimeStamp);
    RETURN SCOPE_IDENTITY();
END
GO

CREATE PROCEDURE [dbo].[sysprogram_Update]
    @SysProgramID int,
    @SysProgramName varchar(30),
    @ProgramDescription varchar(200),
    @ExecutablePath varchar(200),
    @LogDir varchar(250),
    @ScheduleInfo varchar(100),
    @LastRunTime datetime,
    @LastRunStatus varchar(50),
    @NextRunTime datetime,
    @Creator varchar(15),
    @IsErrorReporting bit,
    @IsConfigured bit,
    @Message varchar(255)
AS
BEGIN
    UPDATE [dbo].[SysProgram] SET
        [SysProgramName] = @SysProgramName,
        [ProgramDescription] = @ProgramDescription,
        [ExecutablePath] = @ExecutablePath,
        [LogDir] = @LogDir,
        [ScheduleInfo] = @ScheduleInfo,
        [LastRunTime] = @LastRunTime,
        [LastRunStatus] = @LastRunStatus,
        [NextRunTime] = @NextRunTime,
        [Creator] = @Creator,
        [IsErrorReporting] = @IsErrorReporting,
        [IsConfigured] = @IsConfigured,
        [Message] = @Message
    WHERE [SysProgramID] = @SysProgramID;
END
GO

CREATE PROCEDURE [dbo].[sysprogram_DeleteByDbKey]
    @SysProgramID int
AS
BEGIN
    DELETE FROM [dbo].[SysProgram] WHERE [SysProgramID] = @SysProgramID;
END
GO

CREATE PROCEDURE [dbo].[sysfieldsetting_Insert]
    @SysFieldSettingID bigint = NULL,
    @TableName varchar(30),
    @FieldName varchar(30),
    @UserLabel varchar(50),
    @PreferredWidth int,
    @VisibleIndex int,
    @RecordTimeStamp datetime
AS
BEGIN
    IF @SysFieldSettingID IS NULL SET @SysFieldSettingID = (SELECT ISNULL(MAX([SysFieldSettingID]), 0) + 1 FROM [dbo].[SysFieldSetting]);
    INSERT INTO [dbo].[SysFieldSetting] ([SysFieldSettingID], [TableName], [FieldName], [UserLabel], [PreferredWidth], [VisibleIndex], [RecordTimeStamp])
    VALUES (@SysFieldSettingID, @TableName, @FieldName, @UserLabel, @PreferredWidth, @VisibleIndex, @RecordTimeStamp);
    RETURN @SysFieldSettingID;
END
GO

CREATE PROCEDURE [dbo].[sysfieldsetting_Update]
    @SysFieldSettingID bigint,
    @TableName varchar(30),
    @FieldName varchar(30),
    @UserLabel varchar(50),
    @PreferredWidth int,
    @VisibleIndex int
AS
BEGIN
    UPDATE [dbo].[SysFieldSetting] SET
        [TableName] = @TableName,
        [FieldName] = @FieldName,
        [UserLabel] = @UserLabel,
        [PreferredWidth] = @PreferredWidth,
        [VisibleIndex] = @VisibleIndex
    WHERE [SysFieldSettingID] = @SysFieldSettingID;
END
GO

CREATE PROCEDURE [dbo].[sysfieldsetting_DeleteByDbKey]
    @SysFieldSettingID bigint
AS
BEGIN
    DELETE FROM [dbo].[SysFieldSetting] WHERE [SysFieldSettingID] = @SysFieldSettingID;
END
GO

CREATE PROCEDURE [dbo].[sysfieldsetting_SelectAll]
AS
BEGIN
    SELECT * FROM [dbo].[SysFieldSetting];
END
GO

CREATE PROCEDURE [dbo].[sysfieldsetting_SelectByDbKey]
    @SysFieldSettingID bigint
AS
BEGIN
    SELECT * FROM [dbo].[SysFieldSetting] WHERE [SysFieldSettingID] = @SysFieldSettingID;
END
GO

CREATE PROCEDURE [dbo].[sysevententry_Insert]
    @EventDate datetime,
    @EventType int,
    @Source varchar(100),
    @ProcessName varchar(100),
    @ComputerName varchar(50),
    @UserName varchar(50),
    @Description varchar(max),
    @TechnicalInfo varchar(max),
    @ScreenState varbinary(max)
AS
BEGIN
    INSERT INTO [dbo].[SysEventEntry] ([EventDate], [EventType], [Source], [ProcessName], [ComputerName], [UserName], [Description], [TechnicalInfo], [ScreenState])
    VALUES (@EventDate, @EventType, @Source, @ProcessName, @ComputerName, @UserName, @Description, @TechnicalInfo, @ScreenState);
    RETURN SCOPE_IDENTITY();
END
GO

-- A user's menu groups through the roles given to the user.
CREATE PROCEDURE [dbo].[sysuser_SelectMenuGroup]
    @UserId int
AS
BEGIN
    SELECT rmg.[SysRoleId], rmg.[SysMenuGroupNo], rmg.[AddedBy], rmg.[DateAdded],
        mg.[MenuText], ISNULL(mg.[MenuName], '') AS [MenuName], ISNULL(mg.[ToolTipText], '') AS [ToolTipText]
    FROM [dbo].[SysRoleMenuGroup] rmg
        INNER JOIN [dbo].[SysMenuGroup] mg ON mg.[SysMenuGroupNo] = rmg.[SysMenuGroupNo]
        INNER JOIN [dbo].[SysUserRole] ur ON ur.[SysRoleID] = rmg.[SysRoleId]
    WHERE ur.[SysUserID] = @UserId
    ORDER BY mg.[OrderNo];
END
GO

-- A user's items of one menu group through the roles given to the user.
CREATE PROCEDURE [dbo].[sysuser_SelectMenuGroupItem]
    @UserId int,
    @MenuGroupNo int
AS
BEGIN
    SELECT rmi.[SysRoleId], rmi.[SysMenuGroupNo], rmi.[SysMenuGroupItemNo], rmi.[AddedBy], rmi.[DateAdded],
        mi.[MenuText], ISNULL(mi.[MenuName], '') AS [MenuName], mi.[ToolTipText]
    FROM [dbo].[SysRoleMenuGroupItem] rmi
        INNER JOIN [dbo].[SysMenuGroupItem] mi ON mi.[SysMenuGroupNo] = rmi.[SysMenuGroupNo] AND mi.[SysMenuGroupItemNo] = rmi.[SysMenuGroupItemNo]
        INNER JOIN [dbo].[SysUserRole] ur ON ur.[SysRoleID] = rmi.[SysRoleId]
    WHERE ur.[SysUserID] = @UserId AND rmi.[SysMenuGroupNo] = @MenuGroupNo
    ORDER BY mi.[OrderNo];
END
GO

-- A role's menu groups with their texts.
CREATE PROCEDURE [dbo].[sysrolemenugroup_Select]
    @RoleId int
AS
BEGIN
    SELECT rmg.[SysRoleId], rmg.[SysMenuGroupNo], rmg.[AddedBy], rmg.[DateAdded],
        mg.[MenuText], ISNULL(mg.[MenuName], '') AS [MenuName], ISNULL(mg.[ToolTipText], '') AS [ToolTipText]
    FROM [dbo].[SysRoleMenuGroup] rmg
        INNER JOIN [dbo].[SysMenuGroup] mg ON mg.[SysMenuGroupNo] = rmg.[SysMenuGroupNo]
    WHERE rmg.[SysRoleId] = @RoleId
    ORDER BY mg.[OrderNo];
END
GO

-- Removes all of a role's menu rights (groups and their items) before they are saved anew.
CREATE PROCEDURE [dbo].[sysrolemenugroup_DeleteAll]
    @SysRoleId int
AS
BEGIN
    DELETE FROM [dbo].[SysRoleMenuGroupItem] WHERE [SysRoleId] = @SysRoleId;
    DELETE FROM [dbo].[SysRoleMenuGroup] WHERE [SysRoleId] = @SysRoleId;
END
GO

-- A role's items of one menu group with their texts.
CREATE PROCEDURE [dbo].[sysrolemenugroupitem_Select]
    @RoleId int,
    @GroupNo int
AS
BEGIN
    SELECT rmi.[SysRoleId], rmi.[SysMenuGroupNo], rmi.[SysMenuGroupItemNo], rmi.[AddedBy], rmi.[DateAdded],
        mi.[MenuText], ISNULL(mi.[MenuName], '') AS [MenuName], mi.[ToolTipText]
    FROM [dbo].[SysRoleMenuGroupItem] rmi
        INNER JOIN [dbo].[SysMenuGroupItem] mi ON mi.[SysMenuGroupNo] = rmi.[SysMenuGroupNo] AND mi.[SysMenuGroupItemNo] = rmi.[SysMenuGroupItemNo]
    WHERE rmi.[SysRoleId] = @RoleId AND rmi.[SysMenuGroupNo] = @GroupNo
    ORDER BY mi.[OrderNo];
END
GO

-- A user's roles with their names.
CREATE PROCEDURE [dbo].[sysuserrole_Select]
    @UserId int
AS
BEGIN
    SELECT ur.[SysUserID], ur.[SysRoleID], ur.[BuiltIn], ur.[DateAdded], ur.[LoginName], ur.[RecordTimeStamp], r.[RoleName]
    FROM [dbo].[SysUserRole] ur
        INNER JOIN [dbo].[SysRole] r ON r.[SysRoleID] = ur.[SysRoleID]
    WHERE ur.[SysUserID] = @UserId
    ORDER BY r.[RoleName];
END
GO

CREATE PROCEDURE [dbo].[sysuserrole_DeleteAllRoles]
    @UserId int
AS
BEGIN
    DELETE FROM [dbo].[SysUserRole] WHERE [SysUserID] = @UserId;
END
GO

CREATE PROCEDURE [dbo].[sysuserrole_RemoveAllUserFromRole]
    @RoleId int
AS
BEGIN
    DELETE FROM [dbo].[SysUserRole] WHERE [SysRoleID] = @RoleId;
END
GO

-- The logins that are logged in now (LoggedInUsersForm).
CREATE PROCEDURE [dbo].[syslogin_SelectLoggedIn]
AS
BEGIN
    SELECT * FROM [dbo].[SysLogin] WHERE [LoggedIn] = 1 ORDER BY [LoginName];
END
GO
