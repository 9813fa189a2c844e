<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.Transaction2" %>
<html>
<head><title>Receipt</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Label id="Label1" runat="server" Font-Bold="True" />
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="50"
  OnPageIndexChanged="pageDataBind" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="ProductName" />
<asp:BoundColumn DataField="Amount" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="SalePrice" ItemStyle-HorizontalAlign="Right" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
