<%@ Page Language="C#" AutoEventWireup="false" Inherits="NorthwindSQLDeploy.zsValidate.Backend.Reset.ResetBackend01" %>
<html>
<head><title>Reset</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h3>Reset: ResetSamples.sql</h3>
<asp:Panel id="step1" runat="server">
<asp:TextBox id="fileContent" runat="server" TextMode="MultiLine" ReadOnly="true" Rows="20" Columns="100" />
<p><asp:Button id="Button2" runat="server" Text="Cancel" /> <asp:Button id="Button1" runat="server" Text="Reset" /></p>
</asp:Panel>
</form>
</body>
</html>
