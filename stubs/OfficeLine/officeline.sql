-- Stand-in for the Sage Office Line database schema: the product reads an Office Line database
-- that can't be had here. Only the tables and columns that the console and its plugins read, and
-- a few rows for runs. Run it on a database of its own (the Office Line database of a .cfg).
CREATE TABLE [dbo].[KHKMandanten] (
	[Mandant] [smallint] NOT NULL,
	[Eigenschaft] [smallint] NOT NULL,
	[Wert] [nvarchar](255) NULL,
	CONSTRAINT [PK_KHKMandanten] PRIMARY KEY CLUSTERED ([Mandant], [Eigenschaft])
) ON [PRIMARY]
GO
CREATE TABLE [dbo].[KHKAdressen] (
	[Mandant] [smallint] NOT NULL,
	[Adresse] [int] NOT NULL,
	[Name1] [nvarchar](50) NULL,
	[Ort] [nvarchar](50) NULL,
	[USER_Branche] [varchar](20) NULL,
	[USER_Stammkunde] [smallint] NULL,
	CONSTRAINT [PK_KHKAdressen] PRIMARY KEY CLUSTERED ([Mandant], [Adresse])
) ON [PRIMARY]
GO
CREATE TABLE [dbo].[KHKKontokorrent] (
	[Mandant] [smallint] NOT NULL,
	[Kto] [varchar](20) NOT NULL,
	[KtoArt] [char](1) NOT NULL,
	[Adresse] [int] NULL,
	[USER_Rating] [int] NULL,
	CONSTRAINT [PK_KHKKontokorrent] PRIMARY KEY CLUSTERED ([Mandant], [Kto], [KtoArt])
) ON [PRIMARY]
GO
CREATE TABLE [dbo].[KHKAnsprechpartner] (
	[Mandant] [smallint] NOT NULL,
	[Nummer] [int] NOT NULL,
	[Adresse] [int] NOT NULL,
	[Nachname] [nvarchar](50) NULL,
	[USER_Geburtstag] [datetime] NULL,
	CONSTRAINT [PK_KHKAnsprechpartner] PRIMARY KEY CLUSTERED ([Mandant], [Nummer])
) ON [PRIMARY]
GO
CREATE TABLE [dbo].[KHKArtikel] (
	[Mandant] [smallint] NOT NULL,
	[Artikelnummer] [varchar](30) NOT NULL,
	[Bezeichnung1] [nvarchar](50) NULL,
	[USER_Gewicht] [decimal](18, 4) NULL,
	CONSTRAINT [PK_KHKArtikel] PRIMARY KEY CLUSTERED ([Mandant], [Artikelnummer])
) ON [PRIMARY]
GO
CREATE TABLE [dbo].[KHKGruppen] (
	[Mandant] [smallint] NOT NULL,
	[Typ] [int] NOT NULL,
	[Gruppe] [varchar](20) NOT NULL,
	[Bezeichnung] [nvarchar](50) NULL,
	CONSTRAINT [PK_KHKGruppen] PRIMARY KEY CLUSTERED ([Mandant], [Typ], [Gruppe])
) ON [PRIMARY]
GO
CREATE TABLE [dbo].[KHKTan] (
	[Tabelle] [varchar](50) NOT NULL,
	[Mandant] [smallint] NOT NULL,
	[Tan] [int] NOT NULL,
	CONSTRAINT [PK_KHKTan] PRIMARY KEY CLUSTERED ([Tabelle], [Mandant])
) ON [PRIMARY]
GO
-- The next running number of a table per company in KHKTan (renralin.core DatabaseConnection.GetTan);
-- a new key starts at @Increment.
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
CREATE TABLE [dbo].[USysSetup] (
	[Tree] [varchar](50) NOT NULL,
	[Token] [varchar](50) NOT NULL,
	[Property] [varchar](50) NOT NULL,
	[Value] [nvarchar](255) NULL,
	CONSTRAINT [PK_USysSetup] PRIMARY KEY CLUSTERED ([Tree], [Token], [Property])
) ON [PRIMARY]
GO
CREATE TABLE [dbo].[USysClassFields] (
	[Class] [varchar](50) NOT NULL,
	[Field] [varchar](50) NOT NULL,
	[Description] [nvarchar](100) NULL,
	[Type] [int] NOT NULL,
	[Size] [int] NOT NULL,
	[ReadOnly] [smallint] NOT NULL,
	[ComboBoxMode] [int] NOT NULL,
	[ComboBoxSource] [nvarchar](255) NULL,
	[ComboBoxLimitToList] [smallint] NOT NULL,
	CONSTRAINT [PK_USysClassFields] PRIMARY KEY CLUSTERED ([Class], [Field])
) ON [PRIMARY]
GO
CREATE TABLE [dbo].[USysUserdefinedGroups] (
	[ID] [int] NOT NULL,
	[Type] [int] NOT NULL,
	[Property] [nvarchar](100) NOT NULL,
	CONSTRAINT [PK_USysUserdefinedGroups] PRIMARY KEY CLUSTERED ([ID])
) ON [PRIMARY]
GO
INSERT INTO [KHKMandanten] ([Mandant], [Eigenschaft], [Wert]) VALUES (1, 1, N'Musterfirma GmbH')
INSERT INTO [KHKMandanten] ([Mandant], [Eigenschaft], [Wert]) VALUES (2, 1, N'Beispiel AG')
INSERT INTO [KHKAdressen] ([Mandant], [Adresse], [Name1], [Ort], [USER_Branche], [USER_Stammkunde]) VALUES (1, 10001, N'Müller & Söhne KG', N'Köln', 'HAN', -1)
INSERT INTO [KHKAdressen] ([Mandant], [Adresse], [Name1], [Ort], [USER_Branche], [USER_Stammkunde]) VALUES (1, 10002, N'Schmidt Bau GmbH', N'Bonn', 'BAU', 0)
INSERT INTO [KHKKontokorrent] ([Mandant], [Kto], [KtoArt], [Adresse], [USER_Rating]) VALUES (1, 'D10001', 'D', 10001, 2)
INSERT INTO [KHKAnsprechpartner] ([Mandant], [Nummer], [Adresse], [Nachname], [USER_Geburtstag]) VALUES (1, 1, 10001, N'Meier', '19700315')
INSERT INTO [KHKArtikel] ([Mandant], [Artikelnummer], [Bezeichnung1], [USER_Gewicht]) VALUES (1, 'A-100', N'Schraube M6', 0.0125)
INSERT INTO [USysUserdefinedGroups] ([ID], [Type], [Property]) VALUES (100, 10, N'Branche')
INSERT INTO [KHKGruppen] ([Mandant], [Typ], [Gruppe], [Bezeichnung]) VALUES (1, 100, 'HAN', N'Handel')
INSERT INTO [KHKGruppen] ([Mandant], [Typ], [Gruppe], [Bezeichnung]) VALUES (1, 100, 'BAU', N'Baugewerbe')
INSERT INTO [USysClassFields] VALUES ('Adresse', 'USER_Branche', N'Branche', 10, 20, 0, 2, N'Branche', -1)
INSERT INTO [USysClassFields] VALUES ('Adresse', 'USER_Stammkunde', N'Stammkunde', 1, 2, 0, 0, NULL, 0)
INSERT INTO [USysClassFields] VALUES ('Kontokorrent', 'USER_Rating', N'Bonität', 4, 4, 0, 0, NULL, 0)
INSERT INTO [USysClassFields] VALUES ('Ansprechpartner', 'USER_Geburtstag', N'Geburtstag', 8, 8, 0, 0, NULL, 0)
INSERT INTO [USysClassFields] VALUES ('Artikel', 'USER_Gewicht', N'Gewicht (kg)', 5, 9, 0, 0, NULL, 0)
INSERT INTO [USysSetup] ([Tree], [Token], [Property], [Value]) VALUES ('Admin', 'Info', 'Version', N'8.1')
GO
