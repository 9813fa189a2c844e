<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.MoneyCoupon" %>
<html>
<head><title>Money coupon payments</title></head>
<body>
<form id="Form1" method="post" runat="server">
<table>
<tr><td colspan="2"><asp:RadioButton id="RadioButton1" runat="server" GroupName="DateGroup" Checked="True" AutoPostBack="True" OnCheckedChanged="SelectRadioButton1" />
<asp:RadioButton id="RadioButton2" runat="server" GroupName="DateGroup" AutoPostBack="True" OnCheckedChanged="SelectRadioButton2" /></td></tr>
<tr><td><asp:Label id="Label2" runat="server" /></td><td><asp:Panel id="Panel1" runat="server"><asp:TextBox id="txtSelectDate" runat="server" /></asp:Panel></td></tr>
<tr><td><asp:Label id="Label3" runat="server" Text="From" /></td><td><asp:Panel id="Panel2" runat="server"><asp:TextBox id="txtSelectDateStart" runat="server" /></asp:Panel></td></tr>
<tr><td><asp:Label id="Label4" runat="server" /></td><td><asp:Panel id="Panel3" runat="server"><asp:TextBox id="txtSelectDateEnd" runat="server" /></asp:Panel></td></tr>
<tr><td><asp:Label id="Label1" runat="server" /></td><td><asp:TextBox id="txtSearch" runat="server" /></td></tr>
<tr><td colspan="2"><asp:Button id="btnOK" runat="server" /> <asp:Button id="btnCancel" runat="server" /></td></tr>
</table>
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="50"
  OnPageIndexChanged="pageDataGrid" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="ReceiptNo" />
<asp:BoundColumn DataField="PaidByName" />
<asp:BoundColumn DataField="Amount" ItemStyle-HorizontalAlign="Right" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
