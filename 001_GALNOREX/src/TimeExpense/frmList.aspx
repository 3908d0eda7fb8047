<%@ Page Language="C#" AutoEventWireup="false" Inherits="GALNOREX.frmList" %>
<html>
<head><title>VelroVio Web Suite - List</title><script src="../suite.js"></script></head>
<body>
<form id="Form1" runat="server">
  <asp:Label ID="lblTitle" runat="server" />
  <asp:DataGrid ID="gridlist" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" AllowSorting="true">
    <Columns>
      <asp:HyperLinkColumn DataNavigateUrlField="IDNAME" DataTextField="ID" SortExpression="ID" />
      <asp:BoundColumn DataField="Name" SortExpression="Name" />
    </Columns>
  </asp:DataGrid>
</form>
</body>
</html>
