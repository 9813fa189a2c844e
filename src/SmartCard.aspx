<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.SmartCard" %>
<html>
<head><title>Smart cards</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:RadioButton id="RadioButton1" runat="server" GroupName="ShowMode" Checked="True" />
<asp:RadioButton id="RadioButton2" runat="server" GroupName="ShowMode" />
<asp:Button id="btnSelect" runat="server" />
<asp:Panel id="Panel2" runat="server">
<table>
<tr><td><asp:Label id="Label1" runat="server" Enabled="False" /></td><td><asp:TextBox id="txtByName" runat="server" Enabled="False" /></td></tr>
<tr><td><asp:Label id="Label4" runat="server" Enabled="False" /></td><td><asp:TextBox id="txtByLastName" runat="server" Enabled="False" /></td></tr>
<tr><td><asp:Label id="Label3" runat="server" Enabled="False" /></td><td><asp:TextBox id="txtByPhone" runat="server" Enabled="False" /></td></tr>
<tr><td><asp:Label id="Label2" runat="server" Enabled="False" /></td><td><asp:TextBox id="txtByMobile" runat="server" Enabled="False" /></td></tr>
<tr><td><asp:Label id="Label5" runat="server" Enabled="False" /></td><td><asp:TextBox id="txtByMemberCode" runat="server" Enabled="False" /></td></tr>
<tr><td><asp:Label id="Label6" runat="server" Enabled="False" /></td><td><asp:TextBox id="txtByCardNo" runat="server" Enabled="False" /></td></tr>
</table>
<asp:Button id="btnShow" runat="server" Enabled="False" />
</asp:Panel>
<asp:Panel id="Panel1" runat="server" Visible="False">
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10"
  OnPageIndexChanged="pageDataGrid1" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="MemberTelephone" />
<asp:BoundColumn DataField="CardID" />
<asp:BoundColumn DataField="FirstName" />
<asp:BoundColumn DataField="MemberMobile" />
<asp:BoundColumn DataField="MemberCode" />
<asp:BoundColumn DataField="CurrentAmountMoney" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="RemainingAmount" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="ExpireDate" />
</Columns>
</asp:DataGrid>
</asp:Panel>
</form>
</body>
</html>
