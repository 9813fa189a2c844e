<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.CreditCard" %>
<html>
<head><title>Card payments</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Panel id="Panel1" runat="server">
<table>
<tr><td><asp:Label id="Label2" runat="server" /></td><td><asp:DropDownList id="DropDownList4" runat="server" /></td></tr>
<tr><td><asp:RadioButton id="RadioButton1" runat="server" GroupName="BankGroup" Checked="True" AutoPostBack="True" OnCheckedChanged="SelectBank1" /></td>
<td><asp:DropDownList id="DropDownList1" runat="server" /></td></tr>
<tr><td><asp:RadioButton id="RadioButton2" runat="server" GroupName="BankGroup" AutoPostBack="True" OnCheckedChanged="SelectBank2" /></td>
<td><asp:DropDownList id="DropDownList2" runat="server" /></td></tr>
<tr><td><asp:Label id="Label4" runat="server" /></td><td><asp:DropDownList id="DropDownList3" runat="server" /></td></tr>
<tr><td><asp:Label id="Label14" runat="server" /></td>
<td><asp:TextBox id="txtSelectStart" runat="server" /> - <asp:TextBox id="txtSelectEnd" runat="server" /></td></tr>
<tr><td colspan="2"><asp:Button id="btnGo" runat="server" /></td></tr>
</table>
</asp:Panel>
<asp:Panel id="Panel5" runat="server">
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="50"
  OnPageIndexChanged="pageDataGrid" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="saledate" />
<asp:BoundColumn DataField="CreditCardNo" />
<asp:BoundColumn DataField="ccExpire" />
<asp:BoundColumn DataField="CreditCardType" />
<asp:BoundColumn DataField="bankname" />
<asp:BoundColumn DataField="Amount" ItemStyle-HorizontalAlign="Right" />
</Columns>
</asp:DataGrid>
</asp:Panel>
<asp:Panel id="Panel6" runat="server">
<asp:DataGrid id="DataGrid2" runat="server" AutoGenerateColumns="False" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="CreditCardType" />
<asp:BoundColumn DataField="bankname" />
<asp:BoundColumn DataField="Amount" ItemStyle-HorizontalAlign="Right" />
</Columns>
</asp:DataGrid>
</asp:Panel>
</form>
</body>
</html>
