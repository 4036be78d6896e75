<%@ Page Language="C#" AutoEventWireup="false" Inherits="NorthwindSQLDeploy.zsValidate.Backend.Update.UpdateBackend03" %>
<html>
<head><title>Update</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h3>Update: run the scripts</h3>
<asp:Panel id="step1" runat="server">
<p>Server: <asp:Label id="serverName" runat="server" /><br>Database: <asp:Label id="databaseName" runat="server" /></p>
<asp:Panel id="versionInfo" runat="server">
<p>Database version: <asp:Label id="currentVersion" runat="server" /><br>Latest script: <asp:Label id="newVersion" runat="server" /></p>
</asp:Panel>
<asp:DataGrid id="filesToRun" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn HeaderText="Run"><ItemTemplate>
<asp:CheckBox id="run" runat="server" Checked='<%# (bool)DataBinder.Eval(Container.DataItem, "IsEnabled") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="File"><ItemTemplate>
<asp:HyperLink id="file" runat="server" Target="_blank" Text='<%# DataBinder.Eval(Container.DataItem, "FileName") %>' NavigateUrl='<%# "ViewSQLFile.aspx?FilePath=../DatabaseSQLScripts/" + DataBinder.Eval(Container.DataItem, "FileName") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="Lines" HeaderText="Lines" />
<asp:BoundColumn DataField="GOStatements" HeaderText="GO Statements" />
<asp:TemplateColumn HeaderText="Modified"><ItemTemplate><%# DataBinder.Eval(Container.DataItem, "SQLFile.SQLFileInfo.LastWriteTime", "{0:g}") %></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="UseTransaction" HeaderText="Use Transaction" />
<asp:BoundColumn DataField="IsEnabledDefault" HeaderText="Not Yet Run" />
</Columns>
</asp:DataGrid>
<p><asp:Image id="ImagePass" runat="server" ImageUrl="../images/pass.gif" AlternateText="Pass" Visible="false" />
<asp:Image id="ImageFail" runat="server" ImageUrl="../images/fail.gif" AlternateText="Fail" Visible="false" />
<asp:Label id="msg" runat="server" /><asp:Label id="errMsg" runat="server" ForeColor="Red" /></p>
<p><asp:Button id="btnBack" runat="server" Text="&lt; Back" /> <asp:Button id="btnUpdate" runat="server" Text="Update" /></p>
</asp:Panel>
</form>
</body>
</html>
