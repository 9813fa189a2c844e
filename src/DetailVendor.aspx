<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.DetailVendor" %>
<html>
<head><title>Vendor</title></head>
<body>
<form id="Form1" method="post" runat="server">
<table>
<tr><td><asp:Label id="Label1" runat="server" /></td><td><asp:Label id="Label5" runat="server" /></td></tr>
<tr><td><asp:Label id="label2" runat="server" /></td><td><asp:Label id="Label6" runat="server" /></td></tr>
<tr><td><asp:Label id="Label3" runat="server" /></td><td><asp:Label id="Label7" runat="server" /></td></tr>
<tr><td><asp:Label id="Label4" runat="server" /></td><td><asp:Label id="Label8" runat="server" /></td></tr>
</table>
</form>
</body>
</html>
