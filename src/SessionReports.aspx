<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.SessionReports" %>
<html>
<head><title>Session report</title></head>
<body>
<form id="Form1" method="post" runat="server">
<table>
<tr><td><asp:Label id="Label1" runat="server" /></td><td><asp:DropDownList id="DropDownList1" runat="server" /></td></tr>
<tr><td><asp:Label id="Label2" runat="server" /></td><td><asp:TextBox id="txtSelectDate" runat="server" /></td></tr>
<tr><td colspan="2"><asp:Button id="btnOK" runat="server" /> <asp:Button id="btnCancel" runat="server" /> <asp:Label id="Label3" runat="server" /></td></tr>
</table>
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="200"
  OnPageIndexChanged="pageDataGrid" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="ProductLevelName" />
<asp:BoundColumn DataField="ProductGroupName" />
<asp:BoundColumn DataField="Amount" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="TotalPrice" ItemStyle-HorizontalAlign="Right" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
