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

-- renralin.core (part 002): layouts of forms and grids (LayoutProvider; User '' holds the shared default)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'APP_Layouts' AND xtype = 'U')
CREATE TABLE [dbo].[APP_Layouts] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [User] nvarchar(50) NOT NULL,
    [Namespace] nvarchar(200) NOT NULL,
    [Element] nvarchar(100) NOT NULL,
    [TypeName] nvarchar(100) NULL,
    [Date] datetime NULL,
    [Layout] nvarchar(max) NULL
)
GO

-- renralin.core (part 002): the next running number of a table per company, kept in the Office Line's
-- KHKTan (DatabaseConnection.GetTan); a new key starts at 0 and is raised by @Increment.
IF OBJECT_ID(N'[dbo].[spSysTan]') IS NOT NULL DROP PROCEDURE [dbo].[spSysTan]
GO
CREATE PROCEDURE [dbo].[spSysTan]
    @Table varchar(50),
    @Mandant smallint,
    @Increment int = 1,
    @Tan int OUTPUT
AS
BEGIN
    SET NOCOUNT ON;
    IF EXISTS (SELECT 1 FROM [dbo].[KHKTan] WHERE [Tabelle] = @Table AND [Mandant] = @Mandant)
        UPDATE [dbo].[KHKTan] SET [Tan] = [Tan] + @Increment WHERE [Tabelle] = @Table AND [Mandant] = @Mandant;
    ELSE
        INSERT INTO [dbo].[KHKTan] ([Tabelle], [Mandant], [Tan]) VALUES (@Table, @Mandant, @Increment);
    SELECT @Tan = [Tan] FROM [dbo].[KHKTan] WHERE [Tabelle] = @Table AND [Mandant] = @Mandant;
END
GO
