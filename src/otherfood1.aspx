<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.OtherFood1" %>
<html>
<head><title>Open-price items</title></head>
<body>
<form id="Form1" method="post" runat="server">
<table>
<tr><td><asp:Label id="Label1" runat="server" /></td><td><asp:TextBox id="txtSearch" runat="server" /></td></tr>
<tr><td><asp:Label id="Label2" runat="server" /></td><td><asp:ListBox id="ListBox1" runat="server" Rows="5" SelectionMode="Single" /></td></tr>
<tr><td colspan="2">
<asp:RadioButton id="RadioButton1" runat="server" GroupName="DateChoice" Checked="True" AutoPostBack="True" OnCheckedChanged="SelectRadioButton1" />
<asp:RadioButton id="RadioButton2" runat="server" GroupName="DateChoice" AutoPostBack="True" OnCheckedChanged="SelectRadioButton2" />
</td></tr>
<tr><td><asp:Label id="Label3" runat="server" /></td><td>
<asp:Panel id="Panel1" runat="server"><asp:TextBox id="txtSelectDate" runat="server" /></asp:Panel>
<asp:Panel id="Panel2" runat="server"><asp:Label id="Label4" runat="server" /> <asp:TextBox id="txtSelectStart" runat="server" />
<asp:Label id="Label5" runat="server" /> <asp:TextBox id="txtSelectEnd" runat="server" /></asp:Panel>
</td></tr>
<tr><td colspan="2"><asp:Button id="btnOK" runat="server" /> <asp:Button id="btnCancel" runat="server" /></td></tr>
</table>
<asp:Panel id="Panel3" runat="server">
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="50"
  OnPageIndexChanged="pageDataGrid" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="OtherFoodName" />
<asp:BoundColumn DataField="ProductLevelName" />
<asp:BoundColumn DataField="Amount" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="StaffName" />
<asp:BoundColumn DataField="SaleDate1" />
<asp:BoundColumn DataField="Price" ItemStyle-HorizontalAlign="Right" />
</Columns>
</asp:DataGrid>
</asp:Panel>
</form>
</body>
</html>
