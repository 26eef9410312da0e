-- Tables of the travel system's central database that the admin site reads and writes.
-- Accepted by SQL Server and, through the stand-in in stubs/SqlServer, by SQLite: identity
-- keys are INTEGER PRIMARY KEY; user names compare without case (the stand-in turns the
-- _CI_ collation into SQLite's NOCASE and drops the [dbo] prefix).

CREATE TABLE [dbo].[Country] (
    [CountryID] INTEGER PRIMARY KEY,
    [Name_Unused] NVARCHAR(100),
    [IsActiveWebsite] BIT NOT NULL DEFAULT 1
);

CREATE TABLE [dbo].[Users] (
    [UserID] INTEGER PRIMARY KEY,
    [UserName] NVARCHAR(50) COLLATE Latin1_General_CI_AS NOT NULL,
    [Password] NVARCHAR(50),
    [FullName] NVARCHAR(100),
    [UserLevelID] INT
);

CREATE TABLE [dbo].[UserLevels] (
    [UserLevelID] INT PRIMARY KEY,
    [UserLevelName] NVARCHAR(50)
);

CREATE TABLE [dbo].[UserLevelPermissions] (
    [UserLevelID] INT NOT NULL,
    [TableName] NVARCHAR(100) NOT NULL,
    [Permission] INT NOT NULL,
    PRIMARY KEY ([UserLevelID], [TableName])
);

CREATE TABLE [dbo].[Agents] (
    [AgentID] INTEGER PRIMARY KEY,
    [AgentName_Unused] NVARCHAR(255),
    [CountryID] INT,
    [Phone] NVARCHAR(50),
    [Fax] NVARCHAR(50),
    [Email] NVARCHAR(255),
    [WebSite] NVARCHAR(255),
    [HotLine] NVARCHAR(50),
    [SenderEmail] NVARCHAR(255),
    [SenderName] NVARCHAR(255),
    [BCC] NVARCHAR(255),
    [GoogleMap] NVARCHAR(4000),
    [Show] BIT NOT NULL DEFAULT 1,
    [UserID_Add] INT,
    [Date_Add] DATETIME,
    [UserID_Edit] INT,
    [Date_Edit] DATETIME
);

CREATE TABLE [dbo].[Language] (
    [LanguageID] INTEGER PRIMARY KEY,
    [LanguageName] NVARCHAR(50)
);

CREATE TABLE [dbo].[CompanyBranchDictionary] (
    [DictionaryID] INTEGER PRIMARY KEY,
    [BranchID] INT,
    [LanguageID] INT,
    [Name] NVARCHAR(255),
    [Address] NVARCHAR(1000)
);

CREATE TABLE [dbo].[Company] (
    [CompanyID] INTEGER PRIMARY KEY,
    [Name_Unused] NVARCHAR(255)
);

CREATE TABLE [dbo].[Application] (
    [ApplicationID] INTEGER PRIMARY KEY,
    [ApplicationName] NVARCHAR(255),
    [ApplicationName_EN] NVARCHAR(255),
    [Show_About] BIT NOT NULL DEFAULT 0,
    [Show_Terms] BIT NOT NULL DEFAULT 0,
    [Show_FAQ] BIT NOT NULL DEFAULT 0,
    [Show_The_Travel_System_Website] BIT NOT NULL DEFAULT 0,
    [ViewsAR] INT,
    [ViewsEN] INT
);

CREATE TABLE [dbo].[CompanyTerms] (
    [CompanyTermsID] INTEGER PRIMARY KEY,
    [CompanyID] INT,
    [Name_Unused] NVARCHAR(255),
    [ApplicationIDs] NVARCHAR(255)
);

CREATE TABLE [dbo].[CompanyTermsDictionary] (
    [CompanyTermsDictionaryID] INTEGER PRIMARY KEY,
    [CompanyTermsID] INT,
    [LanguageID] INT,
    [Terms] NVARCHAR(4000)
);

CREATE TABLE [dbo].[UploadFiles] (
    [UploadFileID] INTEGER PRIMARY KEY,
    [Upload] NVARCHAR(255),
    [Title] NVARCHAR(255),
    [UserID_Add] INT,
    [Date_Add] DATETIME,
    [UserID_Edit] INT,
    [Date_Edit] DATETIME
);
