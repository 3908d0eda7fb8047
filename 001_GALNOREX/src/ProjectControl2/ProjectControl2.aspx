<%@ Page Language="C#" AutoEventWireup="false" Inherits="GALNOREX.ProjectControl2.Project_ProjectControl2" %>
<html>
<head><title>VelroVio Web Suite - Project Control</title>
<script src="../suite.js"></script>
</head>
<body>
<form id="form1" runat="server">
  <asp:Label ID="lblProjectID" runat="server" /> <asp:TextBox ID="txtProject" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lstProject" runat="server" Text="..." /><br />
  <asp:Label ID="lblEmployeeID" runat="server" /> <asp:TextBox ID="txtEmployee" runat="server" /> <asp:LinkButton ID="lstEmp" runat="server" Text="..." /><br />
  <asp:Label ID="lblActivity" runat="server" /> <asp:TextBox ID="txtActivity" runat="server" /> <asp:LinkButton ID="lstActivity" runat="server" Text="..." />
  <asp:Label ID="lblControlHrs" runat="server" Text="Control hours" /> <asp:TextBox ID="txtControlHours" runat="server" /><br />
  <asp:Label ID="lblExpense" runat="server" /> <asp:TextBox ID="txtExpense" runat="server" /> <asp:LinkButton ID="lstExpense" runat="server" Text="..." />
  <asp:Label ID="lblControlUnits" runat="server" Text="Control units" /> <asp:TextBox ID="txtControlUnits" runat="server" /><br />
  <asp:HiddenField ID="lineid" runat="server" />
  <asp:ImageButton ID="btnNew" runat="server" AlternateText="New" /> <asp:LinkButton ID="lnkNew" runat="server" Text="New" />
  <asp:ImageButton ID="btnSave" runat="server" AlternateText="Save" /> <asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
  <asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="Update" /> <asp:LinkButton ID="lnkUpdate" runat="server" Text="Update" />
  <asp:ImageButton ID="cmddelete" runat="server" AlternateText="Delete" /> <asp:LinkButton ID="lnkDelete" runat="server" Text="Delete" />
  <asp:ImageButton ID="btnClose" runat="server" AlternateText="Close" /> <asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
  <asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
  <asp:DataGrid ID="gridEmpControlData" runat="server" AutoGenerateColumns="false">
    <Columns>
      <asp:ButtonColumn CommandName="Select" Text="Select" ButtonType="PushButton" />
      <asp:BoundColumn DataField="LineID" HeaderText="Line" />
      <asp:BoundColumn DataField="EmployeeID" />
      <asp:BoundColumn DataField="ProjectID" />
      <asp:BoundColumn DataField="ItemID" />
      <asp:BoundColumn DataField="HoursUnits" />
      <asp:TemplateColumn><ItemTemplate><asp:CheckBox ID="chkIsExpense" runat="server" Enabled="false" /></ItemTemplate></asp:TemplateColumn>
    </Columns>
  </asp:DataGrid>
</form>
</body>
</html>
