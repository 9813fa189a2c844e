<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.Vendor1" %>
<html>
<head><title>Purchase documents by vendor</title></head>
<body>
<form id="Form1" method="post" runat="server">
<table>
<tr><td><asp:Label id="Label1" runat="server" /></td>
<td><asp:DropDownList id="DropDownList1" runat="server" AutoPostBack="True" OnSelectedIndexChanged="mySelectGroup" /></td></tr>
<tr><td><asp:Label id="Label2" runat="server" /></td>
<td><asp:ListBox id="ListBox1" runat="server" SelectionMode="Multiple" Rows="6" /></td></tr>
<tr><td><asp:Label id="Label5" runat="server" /></td>
<td><asp:ListBox id="ListBox2" runat="server" SelectionMode="Multiple" Rows="4" /></td></tr>
<tr><td><asp:Label id="Label3" runat="server" /></td>
<td><asp:TextBox id="txtSelectStart" runat="server" /> <asp:Button id="btnSelectStart" runat="server" Text="..." /></td></tr>
<tr><td><asp:Label id="Label4" runat="server" /></td>
<td><asp:TextBox id="txtSelectEnd" runat="server" /> <asp:Button id="btnSelectEnd" runat="server" Text="..." /></td></tr>
<tr><td colspan="2"><asp:Button id="btnOK" runat="server" /> <asp:Button id="btnCancel" runat="server" /></td></tr>
</table>
<asp:Panel id="Panel1" runat="server">
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="50"
  OnPageIndexChanged="pageDataGrid">
<Columns>
<asp:BoundColumn DataField="DocumentDate" />
<asp:BoundColumn DataField="VendorName" />
<asp:BoundColumn DataField="ReceiptNo" />
<asp:BoundColumn DataField="ProductLevelName" />
<asp:BoundColumn DataField="Price" ItemStyle-HorizontalAlign="Right" />
</Columns>
</asp:DataGrid>
</asp:Panel>
</form>
</body>
</html>
