<%@ Page Language="C#" AutoEventWireup="false" Inherits="NorthwindSQLDeploy.zsValidate.Backend.Update.UpdateBackend01" %>
<html>
<head><title>Update</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h3>Update: the scripts</h3>
<asp:Panel id="step1" runat="server">
<p>Host: <asp:Label id="hostName" runat="server" /><br>Scripts folder: <asp:Label id="scriptsDir" runat="server" /></p>
<asp:DataGrid id="filesToRun" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:BoundColumn DataField="FileName" HeaderText="File" />
<asp:BoundColumn DataField="Lines" HeaderText="Lines" />
<asp:BoundColumn DataField="GOStatements" HeaderText="GO Statements" />
<asp:BoundColumn DataField="UseTransaction" HeaderText="Use Transaction" />
</Columns>
</asp:DataGrid>
<p><asp:Button id="Button2" runat="server" Text="Cancel" /> <asp:Button id="Button1" runat="server" Text="Next &gt;" /></p>
</asp:Panel>
</form>
</body>
</html>
