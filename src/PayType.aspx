<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.PayType" %>
<html>
<head><title>Payments by pay type</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Panel id="Panel1" runat="server">
<table>
<tr><td><asp:Label id="Label1" runat="server" /></td>
<td><asp:ListBox id="ListBox1" runat="server" SelectionMode="Multiple" Rows="6" /></td></tr>
<tr><td><asp:Label id="Label2" runat="server" /></td>
<td><asp:RadioButton id="RadioButton1" runat="server" GroupName="PayTypeGroup" Text="Credit Card" />
<asp:RadioButton id="RadioButton2" runat="server" GroupName="PayTypeGroup" Text="Smart Card" />
<asp:RadioButton id="RadioButton3" runat="server" GroupName="PayTypeGroup" Text="Prepaid Card" />
<asp:RadioButton id="RadioButton4" runat="server" GroupName="PayTypeGroup" Text="All" Checked="True" /></td></tr>
<tr><td><asp:Label id="Label3" runat="server" /></td>
<td><asp:RadioButton id="RadioButton5" runat="server" GroupName="DateGroup" Checked="True" AutoPostBack="True" OnCheckedChanged="mSelectRadioButton5" />
<asp:RadioButton id="RadioButton6" runat="server" GroupName="DateGroup" AutoPostBack="True" OnCheckedChanged="mSelectRadioButton6" /></td></tr>
</table>
<asp:Panel id="Panel3" runat="server"><asp:TextBox id="txtSelectDate1" runat="server" /></asp:Panel>
<asp:Panel id="Panel4" runat="server"><asp:Label id="Label4" runat="server" /> <asp:TextBox id="txtSelectDateStart" runat="server" />
<asp:Label id="Label5" runat="server" /> <asp:TextBox id="txtSelectDateEnd" runat="server" /></asp:Panel>
<asp:Button id="btnOK" runat="server" /> <asp:Button id="btnCancel" runat="server" />
</asp:Panel>
<asp:Panel id="Panel2" runat="server">
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="50"
  OnPageIndexChanged="pageDataGrid" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="ProductLevelName" />
<asp:BoundColumn DataField="PayType" />
<asp:BoundColumn DataField="Amount" ItemStyle-HorizontalAlign="Right" />
</Columns>
</asp:DataGrid>
</asp:Panel>
</form>
</body>
</html>
