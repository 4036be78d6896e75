-- Version 5: a few sample rows.
SET IDENTITY_INSERT [dbo].[Categories] ON
INSERT INTO [dbo].[Categories] ([CategoryID], [CategoryName], [Description]) VALUES (1, N'Beverages', N'Soft drinks, coffees, teas, beers, and ales')
INSERT INTO [dbo].[Categories] ([CategoryID], [CategoryName], [Description]) VALUES (2, N'Condiments', N'Sweet and savory sauces, relishes, spreads, and seasonings')
INSERT INTO [dbo].[Categories] ([CategoryID], [CategoryName], [Description]) VALUES (3, N'Confections', N'Desserts, candies, and sweet breads')
SET IDENTITY_INSERT [dbo].[Categories] OFF
GO

SET IDENTITY_INSERT [dbo].[Suppliers] ON
INSERT INTO [dbo].[Suppliers] ([SupplierID], [CompanyName], [ContactName], [City], [Country]) VALUES (1, N'Exotic Liquids', N'Charlotte Cooper', N'London', N'UK')
INSERT INTO [dbo].[Suppliers] ([SupplierID], [CompanyName], [ContactName], [City], [Country]) VALUES (2, N'New Orleans Cajun Delights', N'Shelley Burke', N'New Orleans', N'USA')
SET IDENTITY_INSERT [dbo].[Suppliers] OFF
GO

SET IDENTITY_INSERT [dbo].[Products] ON
INSERT INTO [dbo].[Products] ([ProductID], [ProductName], [SupplierID], [CategoryID], [QuantityPerUnit], [UnitPrice], [UnitsInStock], [Discontinued]) VALUES (1, N'Chai', 1, 1, N'10 boxes x 20 bags', 18.00, 39, 0)
INSERT INTO [dbo].[Products] ([ProductID], [ProductName], [SupplierID], [CategoryID], [QuantityPerUnit], [UnitPrice], [UnitsInStock], [Discontinued]) VALUES (2, N'Chang', 1, 1, N'24 - 12 oz bottles', 19.00, 17, 0)
INSERT INTO [dbo].[Products] ([ProductID], [ProductName], [SupplierID], [CategoryID], [QuantityPerUnit], [UnitPrice], [UnitsInStock], [Discontinued]) VALUES (3, N'Aniseed Syrup', 1, 2, N'12 - 550 ml bottles', 10.00, 13, 0)
INSERT INTO [dbo].[Products] ([ProductID], [ProductName], [SupplierID], [CategoryID], [QuantityPerUnit], [UnitPrice], [UnitsInStock], [Discontinued]) VALUES (4, N'Chef Anton''s Cajun Seasoning', 2, 2, N'48 - 6 oz jars', 22.00, 53, 0)
INSERT INTO [dbo].[Products] ([ProductID], [ProductName], [SupplierID], [CategoryID], [QuantityPerUnit], [UnitPrice], [UnitsInStock], [Discontinued]) VALUES (5, N'Chef Anton''s Gumbo Mix', 2, 2, N'36 boxes', 21.35, 0, 1)
SET IDENTITY_INSERT [dbo].[Products] OFF
GO

INSERT INTO [dbo].[Customers] ([CustomerID], [CompanyName], [ContactName], [City], [Country]) VALUES (N'ALFKI', N'Alfreds Futterkiste', N'Maria Anders', N'Berlin', N'Germany')
INSERT INTO [dbo].[Customers] ([CustomerID], [CompanyName], [ContactName], [City], [Country]) VALUES (N'ANATR', N'Ana Trujillo Emparedados y helados', N'Ana Trujillo', N'Mexico D.F.', N'Mexico')
INSERT INTO [dbo].[Customers] ([CustomerID], [CompanyName], [ContactName], [City], [Country]) VALUES (N'AROUT', N'Around the Horn', N'Thomas Hardy', N'London', N'UK')
GO

SET IDENTITY_INSERT [dbo].[Employees] ON
INSERT INTO [dbo].[Employees] ([EmployeeID], [LastName], [FirstName], [Title], [HireDate], [City], [Country], [ReportsTo]) VALUES (2, N'Fuller', N'Andrew', N'Vice President, Sales', '1992-08-14', N'Tacoma', N'USA', NULL)
INSERT INTO [dbo].[Employees] ([EmployeeID], [LastName], [FirstName], [Title], [HireDate], [City], [Country], [ReportsTo]) VALUES (1, N'Davolio', N'Nancy', N'Sales Representative', '1992-05-01', N'Seattle', N'USA', 2)
SET IDENTITY_INSERT [dbo].[Employees] OFF
GO

INSERT INTO [dbo].[Region] ([RegionID], [RegionDescription]) VALUES (1, N'Eastern')
INSERT INTO [dbo].[Region] ([RegionID], [RegionDescription]) VALUES (2, N'Western')
INSERT INTO [dbo].[Territories] ([TerritoryID], [TerritoryDescription], [RegionID]) VALUES (N'01581', N'Westboro', 1)
INSERT INTO [dbo].[Territories] ([TerritoryID], [TerritoryDescription], [RegionID]) VALUES (N'98004', N'Bellevue', 2)
INSERT INTO [dbo].[EmployeeTerritories] ([EmployeeID], [TerritoryID]) VALUES (1, N'98004')
INSERT INTO [dbo].[EmployeeTerritories] ([EmployeeID], [TerritoryID]) VALUES (2, N'01581')
GO

SET IDENTITY_INSERT [dbo].[Shippers] ON
INSERT INTO [dbo].[Shippers] ([ShipperID], [CompanyName], [Phone]) VALUES (1, N'Speedy Express', N'(503) 555-9831')
INSERT INTO [dbo].[Shippers] ([ShipperID], [CompanyName], [Phone]) VALUES (2, N'United Package', N'(503) 555-3199')
SET IDENTITY_INSERT [dbo].[Shippers] OFF
GO

SET IDENTITY_INSERT [dbo].[Orders] ON
INSERT INTO [dbo].[Orders] ([OrderID], [CustomerID], [EmployeeID], [OrderDate], [ShippedDate], [ShipVia], [Freight], [ShipCity], [ShipCountry]) VALUES (10248, N'ALFKI', 1, '1996-07-04', '1996-07-16', 2, 32.38, N'Berlin', N'Germany')
INSERT INTO [dbo].[Orders] ([OrderID], [CustomerID], [EmployeeID], [OrderDate], [ShippedDate], [ShipVia], [Freight], [ShipCity], [ShipCountry]) VALUES (10249, N'ANATR', 2, '1997-03-05', '1997-03-10', 1, 11.61, N'Mexico D.F.', N'Mexico')
INSERT INTO [dbo].[Orders] ([OrderID], [CustomerID], [EmployeeID], [OrderDate], [ShippedDate], [ShipVia], [Freight], [ShipCity], [ShipCountry]) VALUES (10250, N'AROUT', 1, '1997-08-08', '1997-08-12', 2, 65.83, N'London', N'UK')
SET IDENTITY_INSERT [dbo].[Orders] OFF
GO

INSERT INTO [dbo].[Order Details] ([OrderID], [ProductID], [UnitPrice], [Quantity], [Discount]) VALUES (10248, 1, 18.00, 12, 0)
INSERT INTO [dbo].[Order Details] ([OrderID], [ProductID], [UnitPrice], [Quantity], [Discount]) VALUES (10248, 3, 10.00, 10, 0)
INSERT INTO [dbo].[Order Details] ([OrderID], [ProductID], [UnitPrice], [Quantity], [Discount]) VALUES (10249, 2, 19.00, 40, 0.05)
INSERT INTO [dbo].[Order Details] ([OrderID], [ProductID], [UnitPrice], [Quantity], [Discount]) VALUES (10249, 4, 22.00, 9, 0)
INSERT INTO [dbo].[Order Details] ([OrderID], [ProductID], [UnitPrice], [Quantity], [Discount]) VALUES (10250, 5, 21.35, 35, 0.15)
GO
