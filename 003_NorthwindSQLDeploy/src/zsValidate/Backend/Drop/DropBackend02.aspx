<%@ Page Language="C#" AutoEventWireup="false" Inherits="NorthwindSQLDeploy.zsValidate.Backend.Drop.DropBackend02" %>
<html>
<head><title>Drop</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h3>Drop: choose the server</h3>
<asp:Panel id="step1" runat="server">
<table>
<tr><td>Database</td><td><asp:TextBox id="dbName" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Server</td><td><asp:DropDownList id="server" runat="server" /> <asp:Button id="btnRefresh" runat="server" Text="Refresh" /></td></tr>
<tr><td>Login</td><td><asp:RadioButtonList id="loginMethod" runat="server" AutoPostBack="true">
<asp:ListItem Selected="True">Windows login</asp:ListItem>
<asp:ListItem>SQL Server login</asp:ListItem>
</asp:RadioButtonList></td></tr>
<tr><td>User name</td><td><asp:TextBox id="username" runat="server" ReadOnly="true" BackColor="#E0E0E0" /></td></tr>
<tr><td>Password</td><td><asp:TextBox id="password" runat="server" TextMode="Password" ReadOnly="true" BackColor="#E0E0E0" />
<asp:CheckBox id="blankPassword" runat="server" Text="Blank password" AutoPostBack="true" Enabled="false" /></td></tr>
</table>
<p><asp:Button id="btnTestConnection" runat="server" Text="Test Connection" /></p>
<p><asp:Image id="ImagePass" runat="server" ImageUrl="../images/pass.gif" AlternateText="Pass" Visible="false" />
<asp:Image id="ImageFail" runat="server" ImageUrl="../images/fail.gif" AlternateText="Fail" Visible="false" />
<asp:Label id="Msg" runat="server" /><asp:Label id="errMsg" runat="server" ForeColor="Red" /></p>
<p><asp:Button id="btnBack" runat="server" Text="&lt; Back" /> <asp:Button id="btnNext" runat="server" Text="Next &gt;" /></p>
</asp:Panel>
<asp:Panel id="unused" runat="server" Visible="false">
<asp:TextBox id="saPassword" runat="server" /><asp:DataGrid id="filesGrid" runat="server" />
<asp:RadioButtonList id="RadioButtonList1" runat="server" /><asp:TextBox id="TextBox1" runat="server" /><asp:CheckBox id="CheckBox1" runat="server" />
</asp:Panel>
</form>
</body>
</html>
