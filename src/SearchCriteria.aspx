<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.SearchCriteria" %>
<html>
<head><title>Product sales</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Panel id="Panel1" runat="server">
<table>
<tr><td><asp:Label id="Label1" runat="server" /></td>
<td><asp:DropDownList id="DropDownList1" runat="server" AutoPostBack="True" OnSelectedIndexChanged="SelectShop" /></td></tr>
<tr><td><asp:Label id="Label2" runat="server" /></td><td>
<asp:RadioButton id="RadioButton1" runat="server" GroupName="ReportBy" Checked="True" AutoPostBack="True" OnCheckedChanged="SelectReport" />
<asp:TextBox id="txtSelectDate" runat="server" /><br>
<asp:RadioButton id="RadioButton2" runat="server" GroupName="ReportBy" AutoPostBack="True" OnCheckedChanged="SelectReport" />
<asp:DropDownList id="DropDownList2" runat="server" /> <asp:Label id="Label3" runat="server" /> <asp:DropDownList id="DropDownList3" runat="server" /><br>
<asp:RadioButton id="RadioButton3" runat="server" GroupName="ReportBy" AutoPostBack="True" OnCheckedChanged="SelectReport" />
<asp:DropDownList id="DropDownList4" runat="server" /><br>
<asp:RadioButton id="RadioButton4" runat="server" GroupName="ReportBy" AutoPostBack="True" OnCheckedChanged="SelectReport" />
<asp:TextBox id="txtStartDate" runat="server" /> <asp:Label id="Label5" runat="server" /> <asp:TextBox id="txtEndDate" runat="server" />
</td></tr>
</table>
</asp:Panel>
<asp:Panel id="Panel2" runat="server">
<table>
<tr><td><asp:Label id="Label6" runat="server" /></td>
<td><asp:DropDownList id="DropDownList5" runat="server" AutoPostBack="True" OnSelectedIndexChanged="mSelectDropDownList5" /></td></tr>
<tr><td><asp:Label id="Label8" runat="server" /></td><td><asp:DropDownList id="DropDownList6" runat="server" /></td></tr>
<tr><td><asp:Label id="Label7" runat="server" /></td><td><asp:TextBox id="txtNumPerPage" runat="server" Columns="4" /> <asp:Label id="Label4" runat="server" /></td></tr>
</table>
<asp:Button id="btnOK" runat="server" /> <asp:Button id="btnCancel" runat="server" />
</asp:Panel>
<asp:Panel id="Panel3" runat="server">
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowSorting="True"
  OnPageIndexChanged="pageDataGrid" OnSortCommand="SortDataGrid" HeaderStyle-ForeColor="White">
<Columns>
<asp:BoundColumn DataField="ProductName" />
<asp:BoundColumn DataField="Amount1" SortExpression="Amount" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="salePrice1" SortExpression="salePrice" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="myPerCent" ItemStyle-HorizontalAlign="Right" />
</Columns>
</asp:DataGrid>
</asp:Panel>
</form>
</body>
</html>
