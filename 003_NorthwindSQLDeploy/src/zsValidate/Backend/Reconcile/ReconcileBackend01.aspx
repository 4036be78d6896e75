<%@ Page Language="C#" AutoEventWireup="false" Inherits="NorthwindSQLDeploy.zsValidate.Backend.Reconcile.ReconcileBackend01" %>
<html>
<head><title>Reconcile</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h3>Reconcile: the scripts</h3>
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
<p><asp:Image id="Image2" runat="server" ImageUrl="../images/fail.gif" AlternateText="Fail" Visible="false" />
<asp:Label id="errMsg" runat="server" ForeColor="Red" /></p>
<p><asp:Button id="Button2" runat="server" Text="Cancel" /> <asp:Button id="btnNext" runat="server" Text="Next &gt;" /></p>
</asp:Panel>
</form>
</body>
</html>
