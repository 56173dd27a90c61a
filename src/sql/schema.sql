-- The tables and columns that the request-access popup and its data layer use.

CREATE TABLE [UserAccounts] (
    [UserID] INT IDENTITY(1,1) PRIMARY KEY,
    [FirstName] NVARCHAR(50) NOT NULL,
    [Surname] NVARCHAR(50) NOT NULL,
    [EmailAddress] NVARCHAR(255) NOT NULL,
    [UserCultureInfo] NVARCHAR(20) NOT NULL DEFAULT ''
);

CREATE TABLE [SecurityGroupsMembership] (
    [SecurityGroupID] INT NOT NULL,
    [UserID] INT NOT NULL
);

CREATE TABLE [FeaturePermissions] (
    [Feature] NVARCHAR(100) NOT NULL,
    [UserID] INT NOT NULL
);

CREATE TABLE [SystemSettings] (
    [SiteURL] NVARCHAR(255) NOT NULL,
    [CultureInfo] NVARCHAR(20) NOT NULL,
    [IncludeApproversAllRequests] BIT NOT NULL,
    [AccessRequestEmails] BIT NOT NULL
);

CREATE TABLE [PasswordLists] (
    [PasswordListID] INT IDENTITY(1,1) PRIMARY KEY,
    [PasswordList] NVARCHAR(100) NOT NULL,
    [Description] NVARCHAR(255) NOT NULL DEFAULT '',
    [TreePath] NVARCHAR(1000) NOT NULL,
    [ImageFileName] NVARCHAR(255) NOT NULL DEFAULT '',
    [TimeBasedAccessRequired] BIT NOT NULL DEFAULT 0,
    [PropagatePermissions] BIT NOT NULL DEFAULT 0,
    [NoApprovers] INT NOT NULL DEFAULT 1
);

-- Each row grants to a user (UserID) or to a security group (SecurityGroupID).
CREATE TABLE [PasswordListsACL] (
    [PasswordListID] INT NOT NULL,
    [UserID] INT NULL,
    [SecurityGroupID] INT NULL,
    [Permissions] NCHAR(1) NOT NULL
);

CREATE TABLE [Passwords] (
    [PasswordID] INT IDENTITY(1,1) PRIMARY KEY,
    [PasswordListID] INT NOT NULL,
    [Title] NVARCHAR(255) NOT NULL,
    [Description] NVARCHAR(255) NOT NULL DEFAULT ''
);

CREATE TABLE [PasswordsACL] (
    [PasswordID] INT NOT NULL,
    [UserID] INT NULL,
    [SecurityGroupID] INT NULL,
    [Permissions] NCHAR(1) NOT NULL
);

CREATE TABLE [AccessRequests] (
    [AccessRequestID] INT IDENTITY(1,1) PRIMARY KEY,
    [UserID] INT NOT NULL,
    [PasswordListID] INT NOT NULL,
    [PasswordList] NVARCHAR(100) NOT NULL,
    [Description] NVARCHAR(255) NOT NULL,
    [PasswordID] INT NOT NULL,
    [PasswordTitle] NVARCHAR(255) NOT NULL,
    [Reason] NVARCHAR(4000) NOT NULL,
    [Permissions] NCHAR(1) NOT NULL,
    [NoApprovers] INT NOT NULL,
    [StartDate] DATETIME NULL,
    [ExpiryDate] DATETIME NULL,
    [RequestDate] DATETIME NOT NULL
);

CREATE TABLE [AccessRequestApprovers] (
    [AccessRequestID] INT NOT NULL,
    [UserID] INT NOT NULL
);

CREATE TABLE [Notifications] (
    [NotificationID] INT IDENTITY(1,1) PRIMARY KEY,
    [NotificationType] NVARCHAR(100) NOT NULL,
    [UserID] INT NOT NULL,
    [ItemID] INT NOT NULL,
    [DateAdded] DATETIME NOT NULL
);

CREATE TABLE [EmailQueue] (
    [QueueID] INT IDENTITY(1,1) PRIMARY KEY,
    [EmailType] NVARCHAR(100) NOT NULL,
    [UserID] INT NOT NULL,
    [EmailAddress] NVARCHAR(255) NOT NULL,
    [FirstName] NVARCHAR(50) NOT NULL,
    [CCAddress] NVARCHAR(255) NOT NULL,
    [BCCAddress] NVARCHAR(255) NOT NULL,
    [ReplyToAddress] NVARCHAR(255) NOT NULL,
    [Subject] NVARCHAR(255) NOT NULL,
    [AttachmentPath] NVARCHAR(255) NOT NULL,
    [Body] NVARCHAR(4000) NOT NULL,
    [PasswordListID] INT NOT NULL,
    [PasswordID] INT NOT NULL,
    [DateQueued] DATETIME NOT NULL
);

CREATE TABLE [DebugInfo] (
    [DebugInfoID] INT IDENTITY(1,1) PRIMARY KEY,
    [DebugType] NVARCHAR(100) NOT NULL,
    [Details] NVARCHAR(4000) NOT NULL,
    [DebugLevel] NVARCHAR(20) NOT NULL,
    [DateAdded] DATETIME NOT NULL
);
