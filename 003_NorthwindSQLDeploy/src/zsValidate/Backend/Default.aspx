<%@ Page Language="C#" AutoEventWireup="false" Inherits="NorthwindSQLDeploy.zsValidate.Backend.Default" %>
<html>
<head><title>Northwind SQL Deploy</title></head>
<body>
<h3>Northwind sample database</h3>
<ul>
<li><a href="Check/">Check</a> whether the database is up to date</li>
<li><a href="Update/">Update</a> the database with the scripts</li>
<li><a href="Reconcile/">Reconcile</a> the database with the scripts</li>
<li><a href="Reset/">Reset</a> the sample data</li>
<li><a href="Drop/">Drop</a> the database</li>
</ul>
</body>
</html>
