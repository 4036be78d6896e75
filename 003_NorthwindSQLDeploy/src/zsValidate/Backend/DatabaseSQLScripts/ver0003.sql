-- Version 3: the sample views.
CREATE VIEW [dbo].[Alphabetical list of products] AS
SELECT Products.ProductID, Products.ProductName, Products.UnitPrice, Categories.CategoryName
FROM Categories INNER JOIN Products ON Categories.CategoryID = Products.CategoryID
WHERE Products.Discontinued = 0
GO

CREATE VIEW [dbo].[Current Product List] AS
SELECT ProductID, ProductName FROM Products WHERE Discontinued = 0
GO

CREATE VIEW [dbo].[Customer and Suppliers by City] AS
SELECT City, CompanyName, ContactName, 'Customers' AS Relationship FROM Customers
UNION SELECT City, CompanyName, ContactName, 'Suppliers' FROM Suppliers
GO

CREATE VIEW [dbo].[Orders Qry] AS
SELECT Orders.OrderID, Orders.CustomerID, Orders.EmployeeID, Orders.OrderDate, Orders.ShippedDate,
	Orders.ShipVia, Orders.Freight, Customers.CompanyName, Customers.City, Customers.Country
FROM Customers INNER JOIN Orders ON Customers.CustomerID = Orders.CustomerID
GO

CREATE VIEW [dbo].[Order Details Extended] AS
SELECT [Order Details].OrderID, [Order Details].ProductID, Products.ProductName, [Order Details].UnitPrice,
	[Order Details].Quantity, [Order Details].Discount,
	[Order Details].UnitPrice * [Order Details].Quantity * (1 - [Order Details].Discount) AS ExtendedPrice
FROM Products INNER JOIN [Order Details] ON Products.ProductID = [Order Details].ProductID
GO

CREATE VIEW [dbo].[Order Subtotals] AS
SELECT OrderID, SUM(UnitPrice * Quantity * (1 - Discount)) AS Subtotal
FROM [Order Details] GROUP BY OrderID
GO

CREATE VIEW [dbo].[Product Sales for 1997] AS
SELECT Categories.CategoryName, Products.ProductName, SUM([Order Details Extended].ExtendedPrice) AS ProductSales
FROM Categories INNER JOIN Products ON Categories.CategoryID = Products.CategoryID
	INNER JOIN [Order Details Extended] ON Products.ProductID = [Order Details Extended].ProductID
	INNER JOIN Orders ON Orders.OrderID = [Order Details Extended].OrderID
WHERE Orders.ShippedDate BETWEEN '1997-01-01' AND '1997-12-31'
GROUP BY Categories.CategoryName, Products.ProductName
GO

CREATE VIEW [dbo].[Category Sales for 1997] AS
SELECT CategoryName, SUM(ProductSales) AS CategorySales
FROM [Product Sales for 1997] GROUP BY CategoryName
GO

CREATE VIEW [dbo].[Invoices] AS
SELECT Orders.OrderID, Orders.OrderDate, Orders.ShippedDate, Orders.ShipCity, Orders.ShipCountry,
	Customers.CompanyName AS CustomerName, Shippers.CompanyName AS ShipperName,
	[Order Details Extended].ProductName, [Order Details Extended].Quantity,
	[Order Details Extended].ExtendedPrice, Orders.Freight
FROM Shippers INNER JOIN Orders ON Shippers.ShipperID = Orders.ShipVia
	INNER JOIN Customers ON Customers.CustomerID = Orders.CustomerID
	INNER JOIN [Order Details Extended] ON Orders.OrderID = [Order Details Extended].OrderID
GO

CREATE VIEW [dbo].[Products Above Average Price] AS
SELECT ProductName, UnitPrice FROM Products
WHERE UnitPrice > (SELECT AVG(UnitPrice) FROM Products)
GO

CREATE VIEW [dbo].[Products by Category] AS
SELECT Categories.CategoryName, Products.ProductName, Products.QuantityPerUnit, Products.UnitsInStock, Products.Discontinued
FROM Categories INNER JOIN Products ON Categories.CategoryID = Products.CategoryID
WHERE Products.Discontinued <> 1
GO

CREATE VIEW [dbo].[Quarterly Orders] AS
SELECT DISTINCT Customers.CustomerID, Customers.CompanyName, Customers.City, Customers.Country
FROM Customers INNER JOIN Orders ON Customers.CustomerID = Orders.CustomerID
WHERE Orders.OrderDate BETWEEN '1997-01-01' AND '1997-12-31'
GO

CREATE VIEW [dbo].[Sales by Category] AS
SELECT Categories.CategoryID, Categories.CategoryName, Products.ProductName,
	SUM([Order Details Extended].ExtendedPrice) AS ProductSales
FROM Categories INNER JOIN Products ON Categories.CategoryID = Products.CategoryID
	INNER JOIN [Order Details Extended] ON Products.ProductID = [Order Details Extended].ProductID
GROUP BY Categories.CategoryID, Categories.CategoryName, Products.ProductName
GO

CREATE VIEW [dbo].[Sales Totals by Amount] AS
SELECT [Order Subtotals].Subtotal AS SaleAmount, Orders.OrderID, Customers.CompanyName, Orders.ShippedDate
FROM Customers INNER JOIN Orders ON Customers.CustomerID = Orders.CustomerID
	INNER JOIN [Order Subtotals] ON Orders.OrderID = [Order Subtotals].OrderID
WHERE [Order Subtotals].Subtotal > 500
GO

CREATE VIEW [dbo].[Summary of Sales by Quarter] AS
SELECT Orders.ShippedDate, Orders.OrderID, [Order Subtotals].Subtotal
FROM Orders INNER JOIN [Order Subtotals] ON Orders.OrderID = [Order Subtotals].OrderID
WHERE Orders.ShippedDate IS NOT NULL
GO

CREATE VIEW [dbo].[Summary of Sales by Year] AS
SELECT Orders.ShippedDate, Orders.OrderID, [Order Subtotals].Subtotal
FROM Orders INNER JOIN [Order Subtotals] ON Orders.OrderID = [Order Subtotals].OrderID
WHERE Orders.ShippedDate IS NOT NULL
GO
