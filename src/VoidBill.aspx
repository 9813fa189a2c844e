<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.VoidBill" %>
<html>
<head><title>Voided bills</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Panel id="Panel1" runat="server">
<table>
<tr><td><asp:Label id="Label1" runat="server" /></td><td><asp:DropDownList id="DropDownList1" runat="server" /></td></tr>
<tr><td></td><td><asp:RadioButton id="RadioButton1" runat="server" GroupName="ModeGroup" Checked="True" AutoPostBack="True" OnCheckedChanged="SelectRadioButton1" />
<asp:RadioButton id="RadioButton2" runat="server" GroupName="ModeGroup" AutoPostBack="True" OnCheckedChanged="SelectRadioButton2" />
<asp:RadioButton id="RadioButton3" runat="server" GroupName="ModeGroup" AutoPostBack="True" OnCheckedChanged="SelectRadioButton3" /></td></tr>
</table>
<asp:Panel id="Panel3" runat="server"><asp:Label id="Label4" runat="server" />
<asp:ListBox id="ListBox1" runat="server" SelectionMode="Multiple" Rows="6" /></asp:Panel>
<asp:Panel id="Panel2" runat="server"><asp:Label id="Label7" runat="server" /> <asp:DropDownList id="DropDownList2" runat="server" />
<asp:Label id="Label8" runat="server" /> <asp:TextBox id="txtHeader" runat="server" Columns="4" />
<asp:Label id="Label3" runat="server" /> <asp:TextBox id="txtReceiptID" runat="server" Columns="6" /></asp:Panel>
<asp:Label id="Label2" runat="server" />
<asp:Panel id="Panel4" runat="server"><asp:RadioButton id="RadioButton4" runat="server" GroupName="DateGroup" Checked="True" AutoPostBack="True" OnCheckedChanged="SelectRadioButton4" />
<asp:RadioButton id="RadioButton5" runat="server" GroupName="DateGroup" AutoPostBack="True" OnCheckedChanged="SelectRadioButton5" /></asp:Panel>
<asp:Panel id="Panel5" runat="server"><asp:TextBox id="txtSelectDate1" runat="server" /></asp:Panel>
<asp:Panel id="Panel6" runat="server"><asp:Label id="Label5" runat="server" /> <asp:TextBox id="txtSelectDateStart" runat="server" />
<asp:Label id="Label6" runat="server" /> <asp:TextBox id="txtSelectDateEnd" runat="server" /></asp:Panel>
<asp:Button id="btnOK" runat="server" /> <asp:Button id="btnCancel" runat="server" />
</asp:Panel>
<asp:Panel id="Panel7" runat="server">
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="50"
  OnPageIndexChanged="pageDataGrid" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="ReceiptNo" />
<asp:BoundColumn DataField="StaffName" />
<asp:BoundColumn DataField="TotalPrice" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="DisCountPrice" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="SalePrice" ItemStyle-HorizontalAlign="Right" />
</Columns>
</asp:DataGrid>
</asp:Panel>
<asp:Panel id="Panel8" runat="server">
<asp:DataGrid id="DataGrid2" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="50"
  OnPageIndexChanged="pageDataGrid1" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="ReceiptNo" />
<asp:BoundColumn DataField="TotalPrice" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="DisCountPrice" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="SalePrice" ItemStyle-HorizontalAlign="Right" />
</Columns>
</asp:DataGrid>
</asp:Panel>
</form>
</body>
</html>
