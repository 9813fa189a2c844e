<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.Void" %>
<html>
<head><title>Voided items</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Label id="Label9" runat="server" Font-Bold="True" />
<asp:Panel id="Panel1" runat="server">
<table>
<tr><td><asp:Label id="Label1" runat="server" /></td>
<td><asp:DropDownList id="DropDownList1" runat="server" AutoPostBack="True" OnSelectedIndexChanged="mSelectDropDownList1" /></td></tr>
</table>
</asp:Panel>
<asp:Panel id="Panel2" runat="server">
<table>
<tr><td><asp:Label id="Label2" runat="server" /></td>
<td><asp:ListBox id="ListBox1" runat="server" SelectionMode="Multiple" Rows="6" AutoPostBack="True" OnSelectedIndexChanged="mSelectListBox1" /></td>
<td><asp:Label id="Label3" runat="server" /></td>
<td><asp:ListBox id="ListBox2" runat="server" SelectionMode="Multiple" Rows="6" /></td></tr>
</table>
</asp:Panel>
<asp:Panel id="Panel3" runat="server">
<asp:Label id="Label7" runat="server" />
<asp:RadioButton id="RadioButton1" runat="server" GroupName="DateGroup" Checked="True" AutoPostBack="True" OnCheckedChanged="mSelectRadioButton1" />
<asp:RadioButton id="RadioButton2" runat="server" GroupName="DateGroup" AutoPostBack="True" OnCheckedChanged="mSelectRadioButton2" />
<asp:Panel id="Panel4" runat="server"><asp:Label id="Label4" runat="server" /> <asp:TextBox id="txtSelectDate1" runat="server" /></asp:Panel>
<asp:Panel id="Panel5" runat="server"><asp:Label id="Label5" runat="server" /> <asp:TextBox id="txtSelectDateStart" runat="server" />
<asp:Label id="Label6" runat="server" /> <asp:TextBox id="txtSelectDateEnd" runat="server" /></asp:Panel>
<asp:Label id="Label8" runat="server" />
<asp:RadioButton id="RadioButton3" runat="server" GroupName="ListByGroup" Checked="True" />
<asp:RadioButton id="RadioButton4" runat="server" GroupName="ListByGroup" />
<asp:RadioButton id="RadioButton5" runat="server" GroupName="ListByGroup" />
<br /><asp:Button id="btnOK" runat="server" /> <asp:Button id="btnCancel" runat="server" />
</asp:Panel>
<asp:Panel id="Panel6" runat="server">
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="50"
  OnPageIndexChanged="pageDataGrid" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="ProductName" />
<asp:BoundColumn DataField="Amount" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="TotalPrice" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="DisCountPrice" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="SalePrice" ItemStyle-HorizontalAlign="Right" />
</Columns>
</asp:DataGrid>
</asp:Panel>
</form>
</body>
</html>
