<%@ Page Language="C#" AutoEventWireup="false" Inherits="GALNOREX.ProjectControl2.Project_ProjectControl" %>
<html>
<head><title>VelroVio Web Suite - Project Control</title>
<script src="../suite.js"></script>
</head>
<body>
<form id="form1" runat="server">
  Project <asp:TextBox ID="txtProject" runat="server" AutoPostBack="true" />
  <asp:Button ID="btnSave" runat="server" Text="Save" />
  <asp:Button ID="btnAssignFromBudget" runat="server" Text="Assign from budget" />
  <asp:Button ID="btnClose" runat="server" Text="Close" />
  <a href="ProjectControl2.aspx">Control hours and units</a><br />
  <asp:Label ID="lblMessage" runat="server" />
  <asp:DataGrid ID="gridEmployee" runat="server" AutoGenerateColumns="false">
    <Columns>
      <asp:BoundColumn DataField="ItemID" HeaderText="Employee" />
      <asp:BoundColumn DataField="Item1" HeaderText="Name" />
      <asp:TemplateColumn HeaderText="Assigned"><ItemTemplate> <asp:CheckBox ID="chkAssigned" runat="server" /> </ItemTemplate></asp:TemplateColumn>
    </Columns>
  </asp:DataGrid>
  <asp:DataGrid ID="gridActivity" runat="server" AutoGenerateColumns="false">
    <Columns>
      <asp:BoundColumn DataField="ItemID" HeaderText="Activity" />
      <asp:BoundColumn DataField="Item1" HeaderText="Description" />
      <asp:TemplateColumn HeaderText="Assigned"><ItemTemplate> <asp:CheckBox ID="chkAssigned" runat="server" /> </ItemTemplate></asp:TemplateColumn>
    </Columns>
  </asp:DataGrid>
  <asp:DataGrid ID="gridExpense" runat="server" AutoGenerateColumns="false">
    <Columns>
      <asp:BoundColumn DataField="ItemID" HeaderText="Expense" />
      <asp:BoundColumn DataField="Item1" HeaderText="Description" />
      <asp:TemplateColumn HeaderText="Assigned"><ItemTemplate> <asp:CheckBox ID="chkAssigned" runat="server" /> </ItemTemplate></asp:TemplateColumn>
    </Columns>
  </asp:DataGrid>
</form>
</body>
</html>
