<%@ Page Language="C#" AutoEventWireup="true" Inherits="GALNOREX.Budget" %>
<html>
<head><title>VelroVio Web Suite - Budget</title>
<script src="../suite.js"></script>
</head>
<body>
<form id="Form1" runat="server">
  <input type="hidden" id="Hidden2" value="0" />
  Budget <asp:DropDownList ID="ddBudgetId" runat="server" AutoPostBack="true" />
  Created by <asp:TextBox ID="txtCreatedby" runat="server" /> <asp:LinkButton ID="lstEmp" runat="server" Text="..." />
  <asp:CheckBox ID="chkShowVendors" runat="server" AutoPostBack="true" Text="Show vendors" /><br />
  <asp:Panel ID="pnlService" runat="server"><asp:Button ID="btnService" runat="server" Text="Services" OnClick="btnService_Click" /></asp:Panel>
  <asp:Panel ID="pnlExpense" runat="server"><asp:Button ID="btnExpense" runat="server" Text="Expenses" OnClick="btnExpense_Click" /></asp:Panel>
  <asp:DataGrid ID="gridService" runat="server" AutoGenerateColumns="false" AllowSorting="true">
    <Columns>
      <asp:BoundColumn DataField="BAID" HeaderText="ID" />
      <asp:BoundColumn DataField="EmployeeID" HeaderText="Employee" SortExpression="EmployeeID" />
      <asp:BoundColumn DataField="EGID" HeaderText="Employee group" SortExpression="EGID" />
      <asp:BoundColumn DataField="ActivityID" HeaderText="Activity" SortExpression="ActivityID" />
      <asp:BoundColumn DataField="AGID" HeaderText="Activity group" SortExpression="AGID" />
      <asp:BoundColumn DataField="BADescription" HeaderText="Description" SortExpression="BADescription" />
      <asp:BoundColumn DataField="BAHours" HeaderText="Hours" SortExpression="BAHours" />
      <asp:BoundColumn DataField="BARate" HeaderText="Rate" SortExpression="BARate" />
      <asp:BoundColumn HeaderText="Amount" />
      <asp:ButtonColumn CommandName="Select" Text="Select" ButtonType="PushButton" />
    </Columns>
  </asp:DataGrid>
  <asp:DataGrid ID="GridExpense" runat="server" AutoGenerateColumns="false" AllowSorting="true">
    <Columns>
      <asp:BoundColumn DataField="BEID" HeaderText="ID" />
      <asp:BoundColumn DataField="EmployeeID" HeaderText="Employee" SortExpression="EmployeeID" />
      <asp:BoundColumn DataField="EGID" HeaderText="Employee group" SortExpression="EGID" />
      <asp:BoundColumn DataField="ExpID" HeaderText="Expense" SortExpression="ExpID" />
      <asp:BoundColumn DataField="XGID" HeaderText="Expense group" SortExpression="XGID" />
      <asp:BoundColumn DataField="BEDescription" HeaderText="Description" SortExpression="BEDescription" />
      <asp:BoundColumn DataField="BEUnits" HeaderText="Units" SortExpression="BEUnits" />
      <asp:BoundColumn DataField="BECost" HeaderText="Cost" SortExpression="BECost" />
      <asp:BoundColumn DataField="BEMarkup" HeaderText="Markup %" SortExpression="BEMarkup" />
      <asp:BoundColumn DataField="BETax1" HeaderText="Tax 1 %" SortExpression="BETax1" />
      <asp:BoundColumn DataField="BETax2" HeaderText="Tax 2 %" SortExpression="BETax2" />
      <asp:BoundColumn DataField="BETax3" HeaderText="Tax 3 %" SortExpression="BETax3" />
      <asp:BoundColumn DataField="BEDone" HeaderText="Done" SortExpression="BEDone" />
      <asp:BoundColumn HeaderText="Amount" />
      <asp:ButtonColumn CommandName="Select" Text="Select" ButtonType="PushButton" />
    </Columns>
  </asp:DataGrid>
  <asp:LinkButton ID="lnkAddNewAct" runat="server" Text="Add activity" /> <asp:ImageButton ID="imgaddAct" runat="server" AlternateText="Add activity" />
  <asp:LinkButton ID="lnkAddNewExp" runat="server" Text="Add expense" /> <asp:ImageButton ID="imgaddExp" runat="server" AlternateText="Add expense" /><br />
  Employee <asp:TextBox ID="txtEmp" runat="server" AutoPostBack="true" OnTextChanged="txtEmp_TextChanged" /> <asp:LinkButton ID="lnkEmpList" runat="server" Text="..." />
  Employee group <asp:DropDownList ID="ddEmpGroupId" runat="server" AutoPostBack="true" /><br />
  <asp:TextBox ID="txtact" runat="server" AutoPostBack="true" OnTextChanged="txtact_TextChanged" /> <asp:LinkButton ID="lnkActList" runat="server" Text="..." />
  <asp:DropDownList ID="ddAGID" runat="server" AutoPostBack="true" />
  <asp:DropDownList ID="ddSFS" runat="server" AutoPostBack="true" OnSelectedIndexChanged="ddSFS_SelectedIndexChanged" />
  <asp:TextBox ID="txtExp" runat="server" AutoPostBack="true" OnTextChanged="txtExp_TextChanged" /> <asp:LinkButton ID="lnkExpList" runat="server" Text="..." />
  <asp:DropDownList ID="ddXGID" runat="server" AutoPostBack="true" />
  <asp:DropDownList ID="ddEFS" runat="server" AutoPostBack="true" OnSelectedIndexChanged="ddEFS_SelectedIndexChanged" /><br />
  Description <asp:TextBox ID="txtDesc" runat="server" /><br />
  <asp:Label ID="lblHrs" runat="server" Text="Hours" /> <asp:TextBox ID="txtHrs" runat="server" />
  <asp:Label ID="lblRate" runat="server" Text="Rate" /> <asp:TextBox ID="txtRate" runat="server" />
  <asp:Label ID="lblUnit" runat="server" Text="Units" /> <asp:TextBox ID="txtUnit" runat="server" />
  <asp:Label ID="lblCost" runat="server" Text="Cost" /> <asp:TextBox ID="txtCost" runat="server" />
  <asp:Label ID="lblMU" runat="server" Text="Markup %" /> <asp:TextBox ID="txtMU" runat="server" />
  <asp:Label ID="lblTax1" runat="server" Text="Tax 1 %" /> <asp:TextBox ID="txtTax1" runat="server" />
  <asp:Label ID="lblTax2" runat="server" Text="Tax 2 %" /> <asp:TextBox ID="txtTax2" runat="server" />
  <asp:Label ID="lblTax3" runat="server" Text="Tax 3 %" /> <asp:TextBox ID="txtTax3" runat="server" />
  <asp:TextBox ID="txtDone" runat="server" /><br />
  <asp:ImageButton ID="cmdNew" runat="server" AlternateText="New" /> <asp:LinkButton ID="lnkNew" runat="server" Text="New" />
  <asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" /> <asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
  <asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="Update" /> <asp:LinkButton ID="lnkUpdate" runat="server" Text="Update" />
  <asp:ImageButton ID="cmdDelete" runat="server" AlternateText="Delete" /> <asp:LinkButton ID="lnkDelete" runat="server" Text="Delete" />
  <asp:ImageButton ID="cmdCancel" runat="server" AlternateText="Cancel" /> <asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" />
  <asp:ImageButton ID="cmdDeleteBudget" runat="server" AlternateText="Delete budget" /> <asp:LinkButton ID="lnkDeleteBudget" runat="server" Text="Delete budget" />
  <asp:ImageButton ID="cmdEstimate" runat="server" AlternateText="Create estimate" /> <asp:LinkButton ID="lnkCreateEst" runat="server" Text="Create estimate" />
  <asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" /> <asp:LinkButton ID="lnkPrint" runat="server" Text="Print" />
  <asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" /> <asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
  <asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
</form>
</body>
</html>
