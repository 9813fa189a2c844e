<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.CardDetail" %>
<html>
<head><title>Smart card history</title></head>
<body>
<form id="Form1" method="post" runat="server">
<table>
<tr><td><asp:Label id="Label7" runat="server" /></td><td><asp:Label id="lblName" runat="server" /></td></tr>
<tr><td><asp:Label id="Label3" runat="server" /></td><td><asp:Label id="lblCardID" runat="server" /></td></tr>
<tr><td><asp:Label id="Label5" runat="server" /></td><td><asp:Label id="lblExpireDateTime" runat="server" /></td></tr>
</table>
<asp:Label id="RecordCount" runat="server" /> <asp:Label id="lblPageCount" runat="server" /> <asp:Label id="Label4" runat="server" />
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="50"
  OnPageIndexChanged="pageDataGrid" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="Transactionid1" />
<asp:BoundColumn DataField="HistoryDateTime" />
<asp:BoundColumn DataField="StaffName" />
<asp:BoundColumn DataField="Amount1" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="Total" ItemStyle-HorizontalAlign="Right" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
