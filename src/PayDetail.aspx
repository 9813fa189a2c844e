<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.PayDetail" %>
<html>
<head><title>Payments</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Label id="Label1" runat="server" Font-Bold="True" />
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="50"
  OnPageIndexChanged="pageDataGrid" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="SaleDate" />
<asp:BoundColumn DataField="ReceiptNo" />
<asp:BoundColumn DataField="Amount" ItemStyle-HorizontalAlign="Right" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
