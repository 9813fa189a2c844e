<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.Detail" %>
<html>
<head><title>Bill detail</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Label id="Label1" runat="server" Font-Bold="True" /><br />
<asp:Label id="Label2" runat="server" Font-Bold="True" />
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="50"
  OnPageIndexChanged="pageDataGrid" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="ProductName" />
<asp:BoundColumn DataField="Amount" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="Price" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="DiscountPrice" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="SalePrice" ItemStyle-HorizontalAlign="Right" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
