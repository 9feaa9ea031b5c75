-- Stand-in for the PriteBex database's own table that the plugin's PriteBex check reads
-- (PriteBexConnectionControl): the table [pid.sanMethods] with the fields the check asks for.
IF OBJECT_ID(N'[dbo].[pid.sanMethods]') IS NULL
CREATE TABLE [dbo].[pid.sanMethods](
	[ID] [int] NOT NULL PRIMARY KEY,
	[BIRTHDATE] [datetime] NULL,
	[SANLISTSVISIT] [datetime] NULL,
	[SIDEDATA] [nvarchar](1000) NULL
)
GO
