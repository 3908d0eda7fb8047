<%@ Page Language="C#" AutoEventWireup="false" Inherits="GALNOREX.ReportsNavigator" %>
<html>
<head><title>VelroVio Web Suite - Reports</title></head>
<body>
<form id="Form1" runat="server">
<asp:Panel ID="pnlBodyMain" runat="server">
<asp:Panel ID="pnlBody1" runat="server">
<asp:Panel ID="Panel1" runat="server">
  <p>
    <asp:LinkButton ID="LinkCompany" runat="server" /><br />
    <asp:LinkButton ID="LinkButton2" runat="server" /><br />
    <asp:LinkButton ID="LinkButton5" runat="server" Text="Service Fee Schedule" /><br />
    <asp:LinkButton ID="LinkButton1" runat="server" Text="Staff Performance" /><br />
    <asp:LinkButton ID="LinkButton4" runat="server" Text="Payroll Report" /><br />
    <asp:LinkButton ID="LinkButton3" runat="server" Text="Work In Hand Report" /><br />
    <asp:LinkButton ID="LinkButton9" runat="server" /><br />
    <asp:LinkButton ID="LinkMoreCompany" runat="server" Text="More Company Reports..." /><br />
  </p>
  <p>
    <asp:LinkButton ID="LinkExpense" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton39" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton40" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton41" runat="server" /><br />
    <asp:LinkButton ID="LinkMoreExpense" runat="server" /><br />
  </p>
  <p>
    <asp:LinkButton ID="LinkAging" runat="server" Text="Aging Reports" /><br />
    <asp:LinkButton ID="Linkbutton28" runat="server" Text="Aging Credit Balance" /><br />
    <asp:LinkButton ID="Linkbutton29" runat="server" Text="Aging Report(120 Days)" /><br />
    <asp:LinkButton ID="Linkbutton30" runat="server" Text="Aging Report" /><br />
    <asp:LinkButton ID="LinkMoreAging" runat="server" Text="More Aging Reports..." /><br />
  </p>
  <p>
    <asp:LinkButton ID="LinkEmployee" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton12" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton13" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton14" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton16" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton17" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton18" runat="server" Text="A-Hours B-Hours Comparison" /><br />
    <asp:LinkButton ID="LinkMoreEmployee" runat="server" /><br />
  </p>
  <p>
    <asp:LinkButton ID="LinkBilling" runat="server" Text="Billing Reports" /><br />
    <asp:LinkButton ID="Linkbutton20" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton21" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton23" runat="server" /><br />
    <asp:LinkButton ID="LinkMoreBilling" runat="server" Text="More Billing Reports..." /><br />
  </p>
  <p>
    <asp:LinkButton ID="LinkActivity" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton33" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton34" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton35" runat="server" /><br />
    <asp:LinkButton ID="LinkMoreActivity" runat="server" /><br />
  </p>
  <p>
    <asp:LinkButton ID="LinkProject" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton45" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton46" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton49" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton50" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton43" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton42" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton52" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton53" runat="server" /><br />
    <asp:LinkButton ID="LinkMoreProject" runat="server" /><br />
  </p>
  <p>
    <asp:LinkButton ID="LinkPayment" runat="server" Text="Payment Reports" /><br />
    <asp:LinkButton ID="Linkbutton57" runat="server" Text="Cash Receipts Journal" /><br />
    <asp:LinkButton ID="Linkbutton58" runat="server" Text="Graph-Monthly Cash Receipts" /><br />
    <asp:LinkButton ID="LinkMorePayment" runat="server" Text="More Payment Reports..." /><br />
  </p>
  <p>
    <asp:LinkButton ID="LinkClient" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton25" runat="server" /><br />
    <asp:LinkButton ID="Linkbutton26" runat="server" /><br />
    <asp:LinkButton ID="LinkMoreClient" runat="server" /><br />
  </p>
</asp:Panel>
</asp:Panel>
</asp:Panel>
</form>
</body>
</html>
