-- The basic schema of the app.box database (T-SQL), run by gbCheckBasicDatabase: each table is
-- created when it is missing. Batches are separated by GO.

-- renralin.framework: registry (mdlGlobalRegistry)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'APP_Registry' AND xtype = 'U')
CREATE TABLE [dbo].[APP_Registry] (
    [Token] nvarchar(255) NOT NULL,
    [Property] nvarchar(255) NOT NULL,
    [UserID] int NOT NULL,
    [Station] nvarchar(64) NOT NULL,
    [RootKey] nvarchar(64) NOT NULL,
    [Section] nvarchar(255) NOT NULL,
    [Class] nvarchar(255) NOT NULL,
    [Key] nvarchar(255) NOT NULL,
    [Value] nvarchar(max) NULL,
    [Memo] nvarchar(max) NULL,
    PRIMARY KEY ([Token], [Property])
)
GO

-- renralin.framework: running numbers (glGetTAN)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'SYS_Tan' AND xtype = 'U')
CREATE TABLE [dbo].[SYS_Tan] (
    [Tabelle] varchar(64) NOT NULL PRIMARY KEY,
    [Tan] int NOT NULL
)
GO

-- renralin.framework: menus (navigation.clsMenu)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'APP_Menu' AND xtype = 'U')
CREATE TABLE [dbo].[APP_Menu] (
    [MenuID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SectionKey] nvarchar(255) NOT NULL,
    [MenuKey] nvarchar(255) NULL,
    [PluginClass] nvarchar(255) NULL,
    [SectionText] nvarchar(255) NULL,
    [MenuText] nvarchar(255) NULL,
    [Path] nvarchar(255) NOT NULL,
    [Image] nvarchar(255) NULL,
    [Command] nvarchar(255) NULL,
    [Form] nvarchar(255) NULL,
    [Priority] int NOT NULL DEFAULT 0
)
GO

-- renralin.framework: users and groups (users.clsUser, users.clsUserGroup)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'SYS_Users' AND xtype = 'U')
CREATE TABLE [dbo].[SYS_Users] (
    [UserID] int NOT NULL PRIMARY KEY,
    [LoginName] nvarchar(64) NOT NULL,
    [UserName] nvarchar(128) NULL,
    [Kuerzel] nvarchar(16) NULL,
    [GlobalRights] int NOT NULL DEFAULT 0,
    [GlobalAccess] int NULL,
    [SuperUser] bit NOT NULL DEFAULT 0,
    [Chef] bit NOT NULL DEFAULT 0,
    [Verwalter] bit NOT NULL DEFAULT 0,
    [LastLogin] datetime NULL
)
GO

IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'SYS_UserGroups' AND xtype = 'U')
CREATE TABLE [dbo].[SYS_UserGroups] (
    [UserGroupID] int NOT NULL PRIMARY KEY,
    [Name] nvarchar(64) NOT NULL,
    [GlobalRights] int NOT NULL DEFAULT 0,
    [GlobalAccess] int NULL
)
GO

IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'SYS_UserGroupsUsers' AND xtype = 'U')
CREATE TABLE [dbo].[SYS_UserGroupsUsers] (
    [UserGroupID] int NOT NULL,
    [UserID] int NOT NULL,
    PRIMARY KEY ([UserGroupID], [UserID])
)
GO
