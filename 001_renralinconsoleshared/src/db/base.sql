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

-- Console: rights of users (ObjectType/AuthType 0) and groups (1)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'SYS_Rights' AND xtype = 'U')
CREATE TABLE [dbo].[SYS_Rights] (
    [RightID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Plugin] nvarchar(200) NULL,
    [IndexID] int NULL,
    [ObjectID] int NULL,
    [ObjectType] int NULL,
    [AuthID] int NULL,
    [AuthType] int NULL,
    [Class] nvarchar(255) NULL,
    [Object] nvarchar(255) NULL,
    [ObjectTag] nvarchar(255) NULL,
    [Flags] int NULL
)
GO

IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'SYS_Auth' AND xtype = 'U')
CREATE TABLE [dbo].[SYS_Auth] (
    [AuthID] int NOT NULL,
    [AuthType] int NOT NULL,
    PRIMARY KEY ([AuthID], [AuthType])
)
GO

-- Console: logins, one row a plugin, station and user (LoginHandler)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'SYS_Logins' AND xtype = 'U')
CREATE TABLE [dbo].[SYS_Logins] (
    [Plugin] nvarchar(200) NOT NULL,
    [Station] nvarchar(64) NOT NULL,
    [UserName] nvarchar(128) NOT NULL,
    [LoginName] nvarchar(64) NOT NULL,
    PRIMARY KEY ([Plugin], [Station], [UserName], [LoginName])
)
GO

-- Console: plugins, their files and licences (PluginRegistrator, PluginLoader, clsInstallLicense)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'APP_Plugins' AND xtype = 'U')
CREATE TABLE [dbo].[APP_Plugins] (
    [AssemblyFileName] nvarchar(255) NOT NULL PRIMARY KEY,
    [PluginName] nvarchar(200) NULL,
    [DisplayName] nvarchar(255) NULL,
    [PluginClass] nvarchar(255) NULL,
    [HasSettingsDialog] smallint NULL,
    [HasUserSettingsDialog] smallint NULL,
    [MustInitialize] smallint NULL,
    [Aktiv] smallint NOT NULL DEFAULT 0,
    [FileVersion] nvarchar(64) NULL,
    [PluginFile] nvarchar(255) NULL,
    [Extensions] nvarchar(max) NULL,
    [Gadgets] nvarchar(max) NULL
)
GO

IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'SYS_Files' AND xtype = 'U')
CREATE TABLE [dbo].[SYS_Files] (
    [Filename] nvarchar(255) NOT NULL PRIMARY KEY,
    [DependsOn] nvarchar(255) NULL,
    [Data] varbinary(max) NULL
)
GO

IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'APP_Licenses' AND xtype = 'U')
CREATE TABLE [dbo].[APP_Licenses] (
    [Plugin] nvarchar(200) NOT NULL PRIMARY KEY,
    [License] nvarchar(max) NULL
)
GO

-- Console: favourites of the plugin menu (frmPluginMenu, PluginFavoritsProvider)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'APP_Favorites' AND xtype = 'U')
CREATE TABLE [dbo].[APP_Favorites] (
    [UserID] int NOT NULL,
    [SectionKey] nvarchar(255) NOT NULL,
    [Path] nvarchar(255) NOT NULL,
    [Rang] int NOT NULL DEFAULT 0
)
GO

IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'SYS_Favorites' AND xtype = 'U')
CREATE TABLE [dbo].[SYS_Favorites] (
    [UserID] int NOT NULL,
    [SectionKey] nvarchar(255) NOT NULL,
    [Path] nvarchar(255) NOT NULL,
    [Rang] int NOT NULL DEFAULT 0
)
GO

IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'SYS_FavoritesPlugins' AND xtype = 'U')
CREATE TABLE [dbo].[SYS_FavoritesPlugins] (
    [MenuKey] nvarchar(250) NOT NULL,
    [MenuIndex] int NOT NULL,
    [UserID] int NOT NULL,
    [Plugin] nvarchar(200) NOT NULL,
    [FormKey] nvarchar(100) NULL,
    [MenuCaption] nvarchar(50) NOT NULL,
    [Parameter] nvarchar(max) NULL,
    PRIMARY KEY ([MenuKey], [MenuIndex], [UserID])
)
GO

-- Console: pick lists (clsConsolePickList, frmPickList)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'APP_Gruppen' AND xtype = 'U')
CREATE TABLE [dbo].[APP_Gruppen] (
    [GroupName] nvarchar(100) NOT NULL,
    [Item] nvarchar(255) NOT NULL,
    [Value] nvarchar(255) NULL,
    [Tag] nvarchar(255) NULL,
    [IsSystem] smallint NOT NULL DEFAULT 0,
    [Lock] int NULL,
    PRIMARY KEY ([GroupName], [Item])
)
GO

-- Console: translation (clsResourceReader, clsResourceManager)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'SYS_Sprachen' AND xtype = 'U')
CREATE TABLE [dbo].[SYS_Sprachen] (
    [CultureKey] nvarchar(32) NOT NULL PRIMARY KEY,
    [Culture] nvarchar(32) NOT NULL,
    [Bezeichnung] nvarchar(64) NULL
)
GO

IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'SYS_SprachenControls' AND xtype = 'U')
CREATE TABLE [dbo].[SYS_SprachenControls] (
    [Form] nvarchar(255) NOT NULL,
    [Property] nvarchar(255) NOT NULL,
    [CultureKey] nvarchar(32) NOT NULL,
    [Value] nvarchar(max) NULL,
    [Aktiv] smallint NOT NULL DEFAULT 0,
    PRIMARY KEY ([Form], [Property], [CultureKey])
)
GO

-- Console: links (gSetLink)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'DAT_Links' AND xtype = 'U')
CREATE TABLE [dbo].[DAT_Links] (
    [ClassID] nvarchar(255) NOT NULL,
    [Token] nvarchar(255) NOT NULL,
    [ObjectID] int NOT NULL DEFAULT 0,
    [UserID] int NOT NULL DEFAULT 0,
    [Linkbeschriftung] nvarchar(255) NULL,
    [Link] nvarchar(max) NULL
)
GO

-- Console: documents and their links to objects (clsDocument, clsAttachedDocuments)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'DAT_Dokumente' AND xtype = 'U')
CREATE TABLE [dbo].[DAT_Dokumente] (
    [DokID] int NOT NULL PRIMARY KEY,
    [Titel] nvarchar(255) NULL,
    [Beschreibung] nvarchar(max) NULL,
    [DokNr] nvarchar(64) NULL,
    [Version] nvarchar(32) NULL,
    [Revision] nvarchar(32) NULL,
    [Autor] nvarchar(128) NULL,
    [GueltigAb] datetime NULL,
    [ErstelltAm] datetime NULL,
    [DateiName] nvarchar(255) NULL,
    [DateiPfad] nvarchar(255) NULL,
    [DocumentTreePath] nvarchar(255) NULL,
    [IstVorlage] smallint NULL,
    [Datei] varbinary(max) NULL
)
GO

IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'DAT_DokumenteLinks' AND xtype = 'U')
CREATE TABLE [dbo].[DAT_DokumenteLinks] (
    [ObjektKlasse] nvarchar(100) NOT NULL,
    [ObjektID] nvarchar(200) NOT NULL,
    [DokID] int NOT NULL,
    [PlugBC_OPVorhanden] smallint NULL,
    PRIMARY KEY ([ObjektKlasse], [ObjektID], [DokID])
)
GO

IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'DAT_Kontakte' AND xtype = 'U')
CREATE TABLE [dbo].[DAT_Kontakte] (
    [KontaktID] int NOT NULL PRIMARY KEY,
    [Mandant] nvarchar(16) NULL,
    [Adresse] nvarchar(32) NULL
)
GO

-- Console: holidays and calendars (mdlGlobalKalender); Rechenregel 0 date, 1 Easter, 2 Advent
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'DAT_Feiertage' AND xtype = 'U')
CREATE TABLE [dbo].[DAT_Feiertage] (
    [FeiertagID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Bezeichnung] nvarchar(100) NOT NULL,
    [Bemerkung] nvarchar(255) NULL,
    [Tag] int NULL,
    [Monat] int NULL,
    [Rechenregel] int NOT NULL DEFAULT 0,
    [Gesetzlich] smallint NULL,
    [GanzeTage] smallint NULL
)
GO

IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'DAT_Kalender' AND xtype = 'U')
CREATE TABLE [dbo].[DAT_Kalender] (
    [KalenderID] int NOT NULL PRIMARY KEY,
    [Bezeichnung] nvarchar(100) NULL,
    [Aktiv] smallint NOT NULL DEFAULT -1
)
GO

IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'DAT_KalenderFeiertage' AND xtype = 'U')
CREATE TABLE [dbo].[DAT_KalenderFeiertage] (
    [KalenderID] int NOT NULL,
    [FeiertagID] int NOT NULL,
    PRIMARY KEY ([KalenderID], [FeiertagID])
)
GO

-- Console: time entries (clsZeiteintrag)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'DAT_Zeiterfassung' AND xtype = 'U')
CREATE TABLE [dbo].[DAT_Zeiterfassung] (
    [TimeID] int NOT NULL PRIMARY KEY,
    [ClassID] nvarchar(100) NULL,
    [ObjectID] int NULL,
    [StartTime] datetime NULL,
    [StopTime] datetime NULL,
    [Duration] float NULL,
    [Memo] nvarchar(max) NULL,
    [Erstellt] datetime NULL,
    [LetzteAenderung] datetime NULL,
    [UserID] int NULL,
    [OrderID] int NULL
)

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
