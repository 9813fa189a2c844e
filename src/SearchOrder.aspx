<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports.SearchOrder" %>
<html>
<head><title>Purchase prices</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:RadioButton id="RadioButton1" runat="server" GroupName="SearchBy" Checked="True" AutoPostBack="True" OnCheckedChanged="SelectGroup" />
<asp:Panel id="Panel1" runat="server">
<asp:DropDownList id="DropDownList1" runat="server" AutoPostBack="True" OnSelectedIndexChanged="mSelectDropDownList1" />
<asp:DropDownList id="DropDownList2" runat="server" AutoPostBack="True" OnSelectedIndexChanged="mSelectDropDownList2" /><br>
<asp:ListBox id="ListBox1" runat="server" SelectionMode="Multiple" Rows="6" />
</asp:Panel>
<asp:RadioButton id="RadioButton2" runat="server" GroupName="SearchBy" AutoPostBack="True" OnCheckedChanged="SelectLevel" />
<asp:Panel id="Panel2" runat="server">
<asp:TextBox id="txtSearch" runat="server" />
</asp:Panel>
<asp:Label id="Label1" runat="server" /> <asp:TextBox id="txtSelectStart" runat="server" />
<asp:Label id="Label2" runat="server" /> <asp:TextBox id="txtSelectEnd" runat="server" /><br>
<asp:Button id="btnOK" runat="server" /> <asp:Button id="btnCancel" runat="server" />
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="50"
  AllowSorting="True" OnPageIndexChanged="pageDataGrid" OnSortCommand="SortDataGrid">
<Columns>
<asp:BoundColumn DataField="VendorName" SortExpression="vd.VendorName" />
<asp:BoundColumn DataField="VendorFirstName" />
<asp:BoundColumn DataField="VendorTelephone" />
<asp:BoundColumn DataField="MaterialName" />
<asp:BoundColumn DataField="DocumentDate1" SortExpression="dm.DocumentDate" />
<asp:BoundColumn DataField="ProductPricePerUnit" ItemStyle-HorizontalAlign="Right" />
<asp:BoundColumn DataField="PONo" HeaderText="Document no" SortExpression="dm.DocumentNumber" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
