<%@ Page Language="C#" AutoEventWireup="false" Inherits="GALNOREX.UserPreference" %>
<html>
<head><title>VelroVio Web Suite - Preferences</title></head>
<body>
<form id="Form1" runat="server">
  <asp:ImageButton ID="cmdSave" runat="server" ImageUrl="imagesButton2007/save.gif" AlternateText="Save" />
  <asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
  <asp:LinkButton ID="lnkHelp" runat="server" Text="Help" /><br />
  <asp:CheckBox ID="ichkShowWeekends" runat="server" Text="Show weekends" /><br />
  <asp:CheckBox ID="ichkRBAddNewModeTE" runat="server" Text="Return to new mode after saving a time entry" /><br />
  <asp:CheckBox ID="ichkDoNotShowTotals" runat="server" Text="Do not show totals" /><br />
  <asp:CheckBox ID="chkStartStopTime" runat="server" Text="Show start and stop time" /><br />
  <asp:CheckBox ID="ichkTax1FieldforTE" runat="server" Text="Show tax 1 on time entries" /><br />
  <asp:CheckBox ID="ichkTax2FieldforTE" runat="server" Text="Show tax 2 on time entries" /><br />
  <asp:CheckBox ID="ichkTax3FieldforTE" runat="server" Text="Show tax 3 on time entries" /><br />
  <asp:CheckBox ID="ichkRBAddNewModeEE" runat="server" Text="Return to new mode after saving an expense" /><br />
  <asp:CheckBox ID="ichkTax1FieldforEE" runat="server" Text="Show tax 1 on expenses" /><br />
  <asp:CheckBox ID="ichkTax2FieldforEE" runat="server" Text="Show tax 2 on expenses" /><br />
  <asp:CheckBox ID="ichkTax3FieldforEE" runat="server" Text="Show tax 3 on expenses" />
</form>
</body>
</html>
