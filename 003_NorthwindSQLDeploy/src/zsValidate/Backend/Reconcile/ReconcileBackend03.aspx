<%@ Page Language="C#" AutoEventWireup="false" Inherits="NorthwindSQLDeploy.zsValidate.Backend.Reconcile.ReconcileBackend03" %>
<html>
<head><title>Reconcile</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h3>Reconcile: run</h3>
<asp:Panel id="step1" runat="server">
<table>
<tr><td>Database</td><td><asp:TextBox id="txtdborg" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Temporary database</td><td><asp:TextBox id="txtdbnew" runat="server" ReadOnly="true" /></td></tr>
<tr><td>First script</td><td><asp:HyperLink id="lnkSQLFileName" runat="server" /></td></tr>
</table>
<p><asp:Label id="lblInfo2" runat="server" /></p>
<p><asp:Button id="Button2" runat="server" Text="&lt; Back" /> <asp:Button id="Button1" runat="server" Text="Reconcile" /></p>
</asp:Panel>
</form>
</body>
</html>
