-- Schema of the HR screening (T-SQL, SQL Server). Running numbers per key: table TANStore and
-- procedure stp_get_tan_value (Belrevex.HR.Core DatabaseConnection.GetTan).
IF OBJECT_ID(N'[dbo].[TANStore]') IS NULL
CREATE TABLE [dbo].[TANStore](
	[Id] [int] NOT NULL,
	[TanKey] [nvarchar](100) NOT NULL,
	[TANValue] [int] NOT NULL,
 CONSTRAINT [PK_TANStore] PRIMARY KEY CLUSTERED ([Id] ASC)
)
GO
IF OBJECT_ID(N'[dbo].[stp_get_tan_value]') IS NOT NULL DROP PROCEDURE [dbo].[stp_get_tan_value]
GO
-- A new key starts at 0, a known key is advanced by @increase; @retValue returns the value now stored.
CREATE PROCEDURE [dbo].[stp_get_tan_value]
	@key nvarchar(100),
	@type bigint = NULL,
	@increase int = 1,
	@retValue int OUTPUT
AS
BEGIN
	SET NOCOUNT ON;
	IF EXISTS (SELECT 1 FROM [dbo].[TANStore] WHERE [TanKey] = @key)
		UPDATE [dbo].[TANStore] SET [TANValue] = [TANValue] + @increase WHERE [TanKey] = @key;
	ELSE
		INSERT INTO [dbo].[TANStore] ([Id], [TanKey], [TANValue]) SELECT ISNULL(MAX([Id]), 0) + 1, @key, 0 FROM [dbo].[TANStore];
	SELECT @retValue = [TANValue] FROM [dbo].[TANStore] WHERE [TanKey] = @key;
END
GO
