<%@ Page Language="C#" AutoEventWireup="false" Inherits="GALNOREX.Report_View" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="GALNOREX" %>
<html>
<head><title>VelroVio Web Suite - Report</title>
<script src="../suite.js"></script>
</head>
<body>
<form id="Form1" runat="server">
  <asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" />
  <asp:LinkButton ID="lnkPrint" runat="server" Text="Print" />
  <asp:DropDownList ID="cmbExportType" runat="server">
    <asp:ListItem Value="PDF">PDF</asp:ListItem>
    <asp:ListItem Value="XLS">XLS</asp:ListItem>
    <asp:ListItem Value="DOC">DOC</asp:ListItem>
  </asp:DropDownList>
  <asp:LinkButton ID="lnkExport" runat="server" Text="Export" />
  <asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
  <asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" />
  <asp:LinkButton ID="lnkClose" runat="server" Text="Close" /><br />
  <asp:LinkButton ID="lnkfirst" runat="server" Text="First" />
  <asp:LinkButton ID="PreviousPageLink" runat="server" Text="Previous" />
  <asp:LinkButton ID="lnknext" runat="server" Text="Next" />
  <asp:LinkButton ID="LastPageLink2" runat="server" Text="Last" /><br />
  <asp:Label ID="Label1" runat="server" />
  <CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" />
</form>
</body>
</html>
