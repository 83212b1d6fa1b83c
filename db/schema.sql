-- Schema of the central database of the travel company (Microsoft SQL Server).

CREATE TABLE [dbo].[Users] (
	[UserID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
	[UserName] NVARCHAR(50) NOT NULL,
	[Password] NVARCHAR(50) NOT NULL,
	[FullName] NVARCHAR(100) NULL,
	[UserLevel] INT NOT NULL
)
GO

CREATE TABLE [dbo].[UserLevelPermissions] (
	[UserLevelID] INT NOT NULL,
	[TableName] NVARCHAR(255) NOT NULL,
	[Permission] INT NOT NULL,
	PRIMARY KEY ([UserLevelID], [TableName])
)
GO

CREATE TABLE [dbo].[Country] (
	[CountryID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
	[Name_Unused] NVARCHAR(255) NULL,
	[IsActiveWebsite] BIT NOT NULL DEFAULT 0
)
GO

CREATE TABLE [dbo].[Agents] (
	[AgentID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
	[AgentName_Unused] NVARCHAR(255) NULL,
	[CountryID] INT NOT NULL,
	[Phone] NVARCHAR(50) NULL,
	[Fax] NVARCHAR(50) NULL,
	[Email] NVARCHAR(255) NULL,
	[WebSite] NVARCHAR(255) NULL,
	[HotLine] NVARCHAR(50) NULL,
	[SenderEmail] NVARCHAR(255) NULL,
	[SenderName] NVARCHAR(255) NULL,
	[BCC] NVARCHAR(500) NULL,
	[GoogleMap] NVARCHAR(MAX) NULL,
	[Show] BIT NOT NULL DEFAULT 0,
	[UserID_Add] INT NULL,
	[Date_Add] DATETIME NULL,
	[UserID_Edit] INT NULL,
	[Date_Edit] DATETIME NULL
)
GO

CREATE TABLE [dbo].[Application] (
	[ApplicationID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
	[ApplicationName] NVARCHAR(255) NOT NULL
)
GO

CREATE TABLE [dbo].[ApplicationServices] (
	[ApplicationServiceID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
	[ApplicationID] INT NOT NULL,
	[ServiceName] NVARCHAR(255) NOT NULL,
	[ServiceDescription] NVARCHAR(MAX) NULL
)
GO

CREATE TABLE [dbo].[Company] (
	[CompanyID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
	[Name_Unused] NVARCHAR(255) NULL
)
GO

CREATE TABLE [dbo].[Currency] (
	[CurrencyID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
	[Name_Unused] NVARCHAR(100) NULL
)
GO

CREATE TABLE [dbo].[ClientCompany] (
	[ClientID] INT NOT NULL,
	[CompanyID] INT NOT NULL,
	[Date_Add] DATETIME NULL,
	PRIMARY KEY ([ClientID], [CompanyID])
)
GO

CREATE TABLE [dbo].[CompanyApplicationServices] (
	[ComAppServ_ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
	[CompanyID] INT NOT NULL,
	[ApplicationID] INT NOT NULL,
	[ApplicationServiceID] INT NOT NULL,
	[FromDate] DATETIME NULL,
	[ToDate] DATETIME NULL,
	[IsActive] BIT NOT NULL DEFAULT 0,
	[Price] MONEY NULL,
	[CurrencyID] INT NULL,
	[IsPaid] BIT NOT NULL DEFAULT 0,
	[PayDate] DATETIME NULL,
	[Email] NVARCHAR(255) NULL,
	[Notes] NVARCHAR(MAX) NULL,
	[UserID_Add] INT NULL,
	[Date_Add] DATETIME NULL,
	[UserID_Edit] INT NULL,
	[Date_Edit] DATETIME NULL
)
GO

CREATE TABLE [dbo].[CompanyApplicationServices_Archive] (
	[ArchiveID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
	[ComAppServ_ID] INT NOT NULL,
	[CompanyID] INT NOT NULL,
	[ApplicationID] INT NOT NULL,
	[ApplicationServiceID] INT NOT NULL,
	[FromDate] DATETIME NULL,
	[ToDate] DATETIME NULL,
	[IsActive] BIT NOT NULL DEFAULT 0,
	[Price] MONEY NULL,
	[CurrencyID] INT NULL,
	[IsPaid] BIT NOT NULL DEFAULT 0,
	[PayDate] DATETIME NULL,
	[Email] NVARCHAR(255) NULL,
	[Notes] NVARCHAR(MAX) NULL,
	[UserID_Add] INT NULL,
	[Date_Add] DATETIME NULL,
	[UserID_Edit] INT NULL,
	[Date_Edit] DATETIME NULL
)
GO

CREATE TABLE [dbo].[CompanyBranchContactDictionary] (
	[BranchID] INT NOT NULL,
	[LanguageID] INT NOT NULL,
	[Title] NVARCHAR(255) NULL,
	[Details] NVARCHAR(MAX) NULL,
	[Sort] INT NULL,
	[Show] BIT NOT NULL DEFAULT 0,
	[UserID_Add] INT NULL,
	[Date_Add] DATETIME NULL,
	[UserID_Edit] INT NULL,
	[Date_Edit] DATETIME NULL,
	PRIMARY KEY ([BranchID], [LanguageID])
)
GO

CREATE TABLE [dbo].[UploadFiles] (
	[UploadID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
	[CompanyID] INT NOT NULL,
	[Upload] NVARCHAR(255) NULL,
	[Title] NVARCHAR(255) NULL,
	[UserID_Add] INT NULL,
	[Date_Add] DATETIME NULL,
	[UserID_Edit] INT NULL,
	[Date_Edit] DATETIME NULL
)
GO

CREATE TABLE [dbo].[WebsiteInfo] (
	[WebsiteInfoID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
	[WebsiteName_AR] NVARCHAR(255) NULL,
	[WebsiteName_EN] NVARCHAR(255) NULL,
	[AddressAR] NVARCHAR(500) NULL,
	[AddressEN] NVARCHAR(500) NULL,
	[Hotline] NVARCHAR(50) NULL,
	[Mobile] NVARCHAR(50) NULL,
	[Phone] NVARCHAR(50) NULL,
	[Logo] NVARCHAR(255) NULL,
	[Domain] NVARCHAR(255) NULL,
	[BCC_Emails] NVARCHAR(500) NULL,
	[Sender_Email] NVARCHAR(255) NULL,
	[AboutMailEn] NVARCHAR(MAX) NULL,
	[AboutMailAr] NVARCHAR(MAX) NULL,
	[Map] NVARCHAR(MAX) NULL,
	[FacebookBlugen] NVARCHAR(MAX) NULL,
	[UserID_Add] INT NULL,
	[Date_Add] DATETIME NULL,
	[UserID_Edit] INT NULL,
	[Date_Edit] DATETIME NULL
)
GO

INSERT INTO [dbo].[Users] ([UserName], [Password], [FullName], [UserLevel]) VALUES (N'admin', N'admin', N'Administrator', -1)
GO
