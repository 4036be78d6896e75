-- Drops the sample database if it exists.
IF EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'SSWSQLDeployNorthwindSample')
	DROP DATABASE [SSWSQLDeployNorthwindSample]
GO
