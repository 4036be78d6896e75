<%@ Page Language="C#" AutoEventWireup="false" Inherits="NorthwindSQLDeploy.zsValidate.Backend.Update._Default" %>
