-- Version 4: the sample stored procedures.
CREATE PROCEDURE [dbo].[Ten Most Expensive Products] AS
SET ROWCOUNT 10
SELECT Products.ProductName AS TenMostExpensiveProducts, Products.UnitPrice
FROM Products ORDER BY Products.UnitPrice DESC
SET ROWCOUNT 0
GO

CREATE PROCEDURE [dbo].[Employee Sales by Country] @Beginning_Date datetime, @Ending_Date datetime AS
SELECT Employees.Country, Employees.LastName, Employees.FirstName, Orders.ShippedDate, Orders.OrderID,
	[Order Subtotals].Subtotal AS SaleAmount
FROM Employees INNER JOIN Orders ON Employees.EmployeeID = Orders.EmployeeID
	INNER JOIN [Order Subtotals] ON Orders.OrderID = [Order Subtotals].OrderID
WHERE Orders.ShippedDate BETWEEN @Beginning_Date AND @Ending_Date
GO

CREATE PROCEDURE [dbo].[Sales by Year] @Beginning_Date datetime, @Ending_Date datetime AS
SELECT Orders.ShippedDate, Orders.OrderID, [Order Subtotals].Subtotal, DATENAME(yy, ShippedDate) AS [Year]
FROM Orders INNER JOIN [Order Subtotals] ON Orders.OrderID = [Order Subtotals].OrderID
WHERE Orders.ShippedDate BETWEEN @Beginning_Date AND @Ending_Date
GO

CREATE PROCEDURE [dbo].[CustOrdersDetail] @OrderID int AS
SELECT Products.ProductName, [Order Details].UnitPrice, [Order Details].Quantity,
	[Order Details].Discount, [Order Details].UnitPrice * [Order Details].Quantity * (1 - [Order Details].Discount) AS ExtendedPrice
FROM Products INNER JOIN [Order Details] ON Products.ProductID = [Order Details].ProductID
WHERE [Order Details].OrderID = @OrderID
GO

CREATE PROCEDURE [dbo].[CustOrdersOrders] @CustomerID nchar(5) AS
SELECT OrderID, OrderDate, ShippedDate FROM Orders
WHERE CustomerID = @CustomerID ORDER BY OrderID
GO

CREATE PROCEDURE [dbo].[CustOrderHist] @CustomerID nchar(5) AS
SELECT Products.ProductName, SUM([Order Details].Quantity) AS Total
FROM Products INNER JOIN [Order Details] ON Products.ProductID = [Order Details].ProductID
	INNER JOIN Orders ON Orders.OrderID = [Order Details].OrderID
WHERE Orders.CustomerID = @CustomerID
GROUP BY Products.ProductName
GO

CREATE PROCEDURE [dbo].[SalesByCategory] @CategoryName nvarchar(15), @OrdYear nvarchar(4) = '1998' AS
SELECT Products.ProductName, SUM([Order Details Extended].ExtendedPrice) AS TotalPurchase
FROM Categories INNER JOIN Products ON Categories.CategoryID = Products.CategoryID
	INNER JOIN [Order Details Extended] ON Products.ProductID = [Order Details Extended].ProductID
	INNER JOIN Orders ON Orders.OrderID = [Order Details Extended].OrderID
WHERE Categories.CategoryName = @CategoryName AND DATENAME(yy, Orders.OrderDate) = @OrdYear
GROUP BY Products.ProductName
GO
