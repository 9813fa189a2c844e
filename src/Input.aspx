<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.input" %>
<html>
<head><title>Appointment</title></head>
<body>
<form id="Form1" method="post" runat="server">
<table>
<tr><td><asp:Label id="Label1" runat="server" /></td>
<td><asp:TextBox id="txtCode" runat="server" /> <asp:ImageButton id="ImageButton1" runat="server" AlternateText="Find member" /></td></tr>
<tr><td><asp:Label id="Label2" runat="server" /></td><td><asp:TextBox id="txtName" runat="server" /></td></tr>
<tr><td><asp:Label id="Label3" runat="server" /></td><td><asp:TextBox id="txtLast" runat="server" /></td></tr>
<tr><td><asp:Label id="Label4" runat="server" /></td><td><asp:TextBox id="txtTel" runat="server" /> <asp:Button id="btnSearch" runat="server" /></td></tr>
</table>
<asp:Panel id="Panel2" runat="server">
<asp:DataGrid id="DataGrid2" runat="server" AutoGenerateColumns="False" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="MemberCode" />
<asp:BoundColumn DataField="Link" />
<asp:BoundColumn DataField="MemberTelephone" />
</Columns>
</asp:DataGrid>
</asp:Panel>
<%-- The appointment form stands outside Panel1: inside it, Mono starts the note box with a tab. --%>
<table>
<tr><td><asp:Label id="Label5" runat="server" /></td><td><asp:TextBox id="txtReTel" runat="server" /></td></tr>
<tr><td><asp:Label id="Label6" runat="server" /></td><td><asp:TextBox id="txtSelectDate" runat="server" /> (d/m/yyyy)</td></tr>
<tr><td><asp:Label id="Label7" runat="server" /></td><td><asp:DropDownList id="DropDownList1" runat="server" /> : <asp:TextBox id="txtTime" runat="server" Columns="2" /></td></tr>
<tr><td><asp:Label id="Label8" runat="server" /></td><td><asp:TextBox id="txtNote" runat="server" TextMode="MultiLine" /></td></tr>
<tr><td></td><td><asp:Button id="btnSave" runat="server" /></td></tr>
</table>
<asp:Panel id="Panel1" runat="server">
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="MemberCode" />
<asp:BoundColumn DataField="Link" />
<asp:BoundColumn DataField="MemberTelephone" />
</Columns>
</asp:DataGrid>
</asp:Panel>
</form>
</body>
</html>
