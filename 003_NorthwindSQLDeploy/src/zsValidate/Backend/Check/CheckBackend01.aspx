<%@ Page Language="C#" AutoEventWireup="false" Inherits="NorthwindSQLDeploy.zsValidate.Backend.Check.CheckBackend01" %>
<html>
<head><title>Check</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h3>Check: database version</h3>
<asp:Panel id="step1" runat="server">
<table>
<tr><td>Database version</td><td><asp:TextBox id="currentVersion" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Latest script</td><td><asp:TextBox id="newVersion" runat="server" ReadOnly="true" /></td></tr>
</table>
<p><asp:Image id="ImagePass" runat="server" ImageUrl="../images/pass.gif" AlternateText="Pass" Visible="false" />
<asp:Image id="ImageFail" runat="server" ImageUrl="../images/fail.gif" AlternateText="Fail" Visible="false" />
<asp:Label id="Msg" runat="server" /><asp:Label id="errMsg" runat="server" ForeColor="Red" /></p>
<p><asp:Button id="Button2" runat="server" Text="Finish" /></p>
</asp:Panel>
</form>
</body>
</html>
