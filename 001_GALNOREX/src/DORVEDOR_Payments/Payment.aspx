<%@ Page Language="C#" AutoEventWireup="false" Inherits="GALNOREX.DORVEDOR_Payments.Payment" %>
<%@ Register TagPrefix="uc1" TagName="DateControl" Src="DateControl.ascx" %>
<html>
<head><title>VelroVio Web Suite - Payments</title>
<script src="../suite.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Panel ID="pnlTB" runat="server">
  <asp:ImageButton ID="btnNew" runat="server" AlternateText="New" /><asp:LinkButton ID="lnkNew" runat="server" Text="New" />
  <asp:ImageButton ID="btnSave" runat="server" AlternateText="Save" /><asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
  <asp:ImageButton ID="btnDelete" runat="server" AlternateText="Delete" /><asp:LinkButton ID="lnkDelete" runat="server" Text="Delete" />
  <asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" /><asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" />
  <asp:ImageButton ID="btnPrint" runat="server" AlternateText="Print" /><asp:LinkButton ID="lnkPrint" runat="server" Text="Print" />
  <asp:ImageButton ID="btnClose" runat="server" AlternateText="Close" /><asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
  <asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
</asp:Panel>
<asp:Panel ID="pnlMain" runat="server">
  View by <asp:DropDownList ID="ddViewBy" runat="server" AutoPostBack="true">
    <asp:ListItem>Client</asp:ListItem><asp:ListItem>Project</asp:ListItem><asp:ListItem>Invoice</asp:ListItem>
  </asp:DropDownList>
  <asp:CheckBox ID="chkShowActiveClientOnly" runat="server" Text="Active only" AutoPostBack="true" />
  <asp:CheckBox ID="chkShowActiveProjectIDonly" runat="server" Text="Active only" AutoPostBack="true" /><br />
  <asp:Label ID="lblClient_Inv_ID" runat="server" /> <asp:TextBox ID="txtInv_ClientID" runat="server" AutoPostBack="true" />
  <asp:LinkButton ID="lstclient" runat="server" Text="List" /><br />
  <asp:Label ID="lblProjectID" runat="server" /> <asp:TextBox ID="txtProjectID" runat="server" AutoPostBack="true" />
  <asp:LinkButton ID="lstproject" runat="server" Text="List" /> <asp:Label ID="lblprojname" runat="server" /><br />
  <asp:Label ID="lblPaymethod" runat="server" Text="Method" /> <asp:DropDownList ID="ddPayMethod" runat="server">
    <asp:ListItem>Cash</asp:ListItem><asp:ListItem>Check</asp:ListItem><asp:ListItem>Credit</asp:ListItem><asp:ListItem>Credit Card</asp:ListItem>
    <asp:ListItem>Debit</asp:ListItem><asp:ListItem>EFT</asp:ListItem><asp:ListItem>Money Order</asp:ListItem><asp:ListItem>WriteOff</asp:ListItem>
    <asp:ListItem>Other</asp:ListItem><asp:ListItem>Use Retainer</asp:ListItem>
  </asp:DropDownList>
  <asp:CheckBox ID="chkApplyRet" runat="server" Text="Record as retainer" />
  <asp:CheckBox ID="chkAutoApply" runat="server" Text="Auto apply" /><br />
  <asp:Label ID="lblAmount" runat="server" Text="Amount" /> <asp:TextBox ID="txtAmount" runat="server" />
  <asp:Panel ID="DatePannel" runat="server">Date <uc1:DateControl ID="Payment_DateControl" runat="server" /></asp:Panel>
  <asp:Label ID="lblReference" runat="server" Text="Reference" /> <asp:TextBox ID="txtReference" runat="server" />
  <asp:ListBox ID="lstbxReference" runat="server" DataTextField="PayRef" /><br />
  <asp:Label ID="lblMemo" runat="server" Text="Memo" /> <asp:TextBox ID="txtMemo" runat="server" />
  <asp:ListBox ID="lstbxmemo" runat="server" DataTextField="PayMemo" /><br />
  <asp:Label ID="lblClientRetainerAvailable" runat="server" /> <asp:TextBox ID="txtClientRetainerAvailable" runat="server" ReadOnly="true" />
  <asp:Label ID="lblProjectRetainerAvailable" runat="server" /> <asp:TextBox ID="txtProjectRetainerAvailable" runat="server" ReadOnly="true" /><br />
  <asp:Label ID="lblBalance" runat="server" Text="Balance" /> <asp:TextBox ID="txtBalance" runat="server" ReadOnly="true" />
  <asp:Label ID="lblUnUsedPayment" runat="server" Text="Unused payment" /> <asp:TextBox ID="txtrem" runat="server" />
  <asp:TextBox ID="lblJsRtn" runat="server" /><br />
  <asp:Label ID="lblPreviousPayments" runat="server" Text="Previous payment" /> <asp:TextBox ID="txtPreviousPayment" runat="server" ReadOnly="true" />
  <asp:ImageButton ID="imgcover" runat="server" AlternateText="Previous payments" OnClientClick="return ShowPreviousPayments();" /><br />
  <asp:ImageButton ID="cmdRefresh" runat="server" AlternateText="Refresh" /><asp:LinkButton ID="lnkRefresh" runat="server" Text="Refresh" />
  <asp:CheckBox ID="chkHidePaidInvoices" runat="server" Text="Hide paid invoices" AutoPostBack="true" />
  <asp:Label ID="lblRows" runat="server" Text="Rows" /> <asp:DropDownList ID="ddRows" runat="server" AutoPostBack="true">
    <asp:ListItem>10</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>50</asp:ListItem><asp:ListItem>100</asp:ListItem>
  </asp:DropDownList>
</asp:Panel>
<asp:DataGrid ID="gridPreviousPayments" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10">
  <Columns>
    <asp:ButtonColumn CommandName="Select" Text="Select" />
    <asp:BoundColumn DataField="TransactionInvNum" />
    <asp:BoundColumn DataField="PayID" />
    <asp:BoundColumn DataField="ClientID" />
    <asp:BoundColumn DataField="PayDate" DataFormatString="{0:d}" />
    <asp:BoundColumn DataField="PayAmt" />
    <asp:BoundColumn DataField="TransactionPayAmtApplied" />
    <asp:BoundColumn DataField="PrevPayID" HeaderText="Key" />
    <asp:BoundColumn DataField="PayRef" HeaderText="Reference" />
    <asp:BoundColumn DataField="PayMethod" HeaderText="Method" />
    <asp:BoundColumn DataField="PayMemo" HeaderText="Memo" />
  </Columns>
</asp:DataGrid>
<asp:DataGrid ID="grdApplyPayments" runat="server" AutoGenerateColumns="false" AllowPaging="true" >
  <Columns>
    <asp:TemplateColumn><ItemTemplate><asp:CheckBox ID="chkSelInv" runat="server" /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn><ItemTemplate> <asp:TextBox ID="txtAmntApp" runat="server" Text="0" /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn><ItemTemplate> <asp:TextBox ID="txtLateFeeApp" runat="server" Text="0" /></ItemTemplate></asp:TemplateColumn>
    <asp:BoundColumn DataField="ProjectID" />
    <asp:BoundColumn DataField="TransactionInvNum" />
    <asp:BoundColumn DataField="InvoiceDate" DataFormatString="{0:d}" />
    <asp:BoundColumn DataField="NetBill" />
    <asp:BoundColumn DataField="Paid" />
    <asp:BoundColumn DataField="Balance" />
    <asp:BoundColumn DataField="LateFee" />
    <asp:BoundColumn DataField="ForeignBalance" />
  </Columns>
</asp:DataGrid>
</form>
</body>
</html>
