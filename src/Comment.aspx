<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.Comment" %>
<html>
<head><title>Comments</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Panel id="Panel1" runat="server">
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="Comment" />
</Columns>
</asp:DataGrid>
<asp:TextBox id="TextBox1" runat="server" Visible="False" />
</asp:Panel>
<%-- The comment box stands outside the Panel: inside it, Mono starts the textarea with a tab. --%>
<asp:Label id="Label1" runat="server" /><br>
<asp:TextBox id="txtComment" runat="server" TextMode="MultiLine" Rows="4" Columns="50" /><br>
<asp:Button id="btnInsert" runat="server" />
</form>
</body>
</html>
