IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = '_zsDataVersion')
CREATE TABLE [_zsDataVersion] (
	[ChangeId] [int] IDENTITY (1, 1) NOT NULL PRIMARY KEY,
	[ScriptPath] [nvarchar] (255) NULL,
	[ScriptFile] [nvarchar] (255) NULL,
	[Note] [nvarchar] (255) NULL,
	[EmpUpdated] [nvarchar] (100) NULL,
	[SQLDeployVersion] [nvarchar] (20) NULL,
	[DateCreated] [datetime] NULL DEFAULT (getdate())
)
GO
