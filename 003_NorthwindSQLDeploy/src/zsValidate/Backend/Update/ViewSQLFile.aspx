<%@ Page Language="C#" AutoEventWireup="false" Inherits="NorthwindSQLDeploy.zsValidate.UpdateBackend.ViewSQLFile" %>
<html>
<head><title>SQL file</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Panel id="step1" runat="server">
<h3><asp:Label id="sqlFileName" runat="server" /></h3>
<asp:TextBox id="fileContents" runat="server" TextMode="MultiLine" ReadOnly="true" Rows="30" Columns="100" />
</asp:Panel>
</form>
</body>
</html>
