-- Version 6: countries, and a view to browse the products.
CREATE TABLE [dbo].[Country] (
	[CountryID] [int] IDENTITY (1, 1) NOT NULL ,
	[CountryName] [nvarchar] (15) NOT NULL ,
	CONSTRAINT [PK_Country] PRIMARY KEY CLUSTERED ([CountryID])
)
GO

INSERT INTO [dbo].[Country] ([CountryName]) SELECT DISTINCT [Country] FROM [dbo].[Customers] WHERE [Country] IS NOT NULL
GO

CREATE VIEW [dbo].[Browse] AS
SELECT Products.ProductID, Products.ProductName, Categories.CategoryName, Suppliers.CompanyName AS SupplierName,
	Suppliers.Country, Products.UnitPrice
FROM Products INNER JOIN Categories ON Categories.CategoryID = Products.CategoryID
	INNER JOIN Suppliers ON Suppliers.SupplierID = Products.SupplierID
GO
