<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.SmartCardFill" %>
<html>
<head><title>Smart card top-ups</title></head>
<body>
<form id="Form1" method="post" runat="server">
<table>
<tr><td><asp:Label id="Label1" runat="server" /></td><td><asp:ListBox id="ListBox1" runat="server" SelectionMode="Multiple" Rows="5" /></td></tr>
<tr><td><asp:Label id="Label2" runat="server" /></td><td><asp:TextBox id="txtSelectDateStart" runat="server" /></td></tr>
<tr><td><asp:Label id="Label3" runat="server" /></td><td><asp:TextBox id="txtSelectDateEnd" runat="server" /></td></tr>
</table>
<asp:Button id="btnOK" runat="server" />
<asp:Button id="btnCancel" runat="server" />
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10"
  OnPageIndexChanged="pageDataGrid" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="ProductLevelName" />
<asp:BoundColumn DataField="Status" />
<asp:BoundColumn DataField="MemberCode" />
<asp:BoundColumn DataField="CardID" />
<asp:BoundColumn DataField="Amount" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="Membername" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
