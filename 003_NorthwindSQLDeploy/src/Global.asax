<%@ Application Inherits="NorthwindSQLDeploy.Global" %>
