<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.BankDetail" %>
<html>
<head><title>Card payments</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Label id="lblCard" runat="server" Font-Bold="True" /><br />
<asp:Label id="lblBankName" runat="server" Font-Bold="True" />
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="TransactionNo" />
<asp:BoundColumn DataField="Amount" ItemStyle-HorizontalAlign="Right" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
