-- Tables of the site (SQL Server)

CREATE TABLE [dbo].[Application] (
    [ApplicationID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ApplicationName] NVARCHAR(200) NOT NULL
);

CREATE TABLE [dbo].[ApplicationDetails] (
    [DetailsID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ApplicationID] INT NOT NULL,
    [Tittle_AR] NVARCHAR(500) NOT NULL,
    [Tittle_EN] NVARCHAR(500) NULL,
    [TabName_AR] NVARCHAR(100) NOT NULL,
    [TabName_EN] NVARCHAR(100) NULL,
    [Photo] NVARCHAR(255) NULL,
    [PhotoCaption_AR] NVARCHAR(500) NULL,
    [PhotoCaption_EN] NVARCHAR(500) NULL,
    [Description_AR] NTEXT NULL,
    [Description_EN] NTEXT NULL,
    [Sort] INT NOT NULL,
    [Show] BIT NOT NULL,
    [UserID_Add] INT NULL,
    [Date_Add] DATETIME NULL,
    [UserID_Edit] INT NULL,
    [Date_Edit] DATETIME NULL
);

-- UserLevel -1 is the administrator level, with every right
CREATE TABLE [dbo].[Users] (
    [UserID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserName] NVARCHAR(50) NOT NULL UNIQUE,
    [Password] NVARCHAR(50) NOT NULL,
    [FullName] NVARCHAR(100) NULL,
    [UserLevel] INT NOT NULL
);

-- Rights of a user level on a table, as bits (1: add)
CREATE TABLE [dbo].[UserLevelPermissions] (
    [UserLevelID] INT NOT NULL,
    [TableName] NVARCHAR(255) NOT NULL,
    [Permission] INT NOT NULL,
    PRIMARY KEY ([UserLevelID], [TableName])
);
