<%@ Page Language="C#" AutoEventWireup="false" Inherits="NorthwindSQLDeploy.zsValidate.Backend.Drop._Default" %>
