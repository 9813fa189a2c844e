<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.Search" %>
<html>
<head><title>Appointments</title>
<script type="text/javascript">
function confirm_delete() {
  return confirm('Mark the ticked appointments as done?');
}
</script>
</head>
<body>
<form id="Form1" method="post" runat="server">
<table>
<tr><td><asp:Label id="Label1" runat="server" /></td><td><asp:TextBox id="txtCode" runat="server" /></td></tr>
<tr><td><asp:Label id="Label2" runat="server" /></td><td><asp:TextBox id="txtName" runat="server" /></td></tr>
<tr><td><asp:Label id="Label3" runat="server" /></td><td><asp:TextBox id="txtLast" runat="server" /></td></tr>
<tr><td><asp:Label id="Label4" runat="server" /></td><td><asp:TextBox id="txtTel" runat="server" /></td></tr>
<tr><td><asp:Label id="Label5" runat="server" /></td><td><asp:TextBox id="txtSelectDateStart" runat="server" />
<asp:Label id="Label6" runat="server" /> <asp:TextBox id="txtSelectDateEnd" runat="server" /> (d/m/yyyy)
<asp:ImageButton id="ImageButton1" runat="server" AlternateText="Search" /></td></tr>
<tr><td><asp:Label id="Label7" runat="server" /></td><td><asp:TextBox id="txtNote" runat="server" TextMode="MultiLine" />
<asp:Button id="btnApp" runat="server" /></td></tr>
</table>
<asp:Panel id="Panel2" runat="server">
<asp:DataGrid id="DataGrid2" runat="server" AutoGenerateColumns="False" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="Link" />
<asp:BoundColumn DataField="Telephone" />
</Columns>
</asp:DataGrid>
</asp:Panel>
<asp:Panel id="Panel1" runat="server">
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="20"
  OnPageIndexChanged="pageDataGrid" HeaderStyle-ForeColor="White">
<Columns>
<asp:TemplateColumn>
<ItemTemplate>
<asp:CheckBox id="CheckBox1" runat="server" />
<asp:Label id="Label9" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "AppointmentID") %>' />
</ItemTemplate>
</asp:TemplateColumn>
<asp:BoundColumn DataField="mStatus" />
<asp:BoundColumn DataField="MemberName" />
<asp:BoundColumn DataField="Telephone" />
<asp:BoundColumn DataField="AppointDate" />
</Columns>
</asp:DataGrid>
<asp:Button id="btnUpdate" runat="server" />
</asp:Panel>
</form>
</body>
</html>
