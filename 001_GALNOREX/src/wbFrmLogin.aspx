<%@ Page Language="C#" AutoEventWireup="false" Inherits="GALNOREX.wbFrmLogin" %>
<html>
<head><title>VelroVio Web Suite - Log in</title></head>
<body>
<form id="Form1" runat="server">
  <asp:Label ID="lblVersion" runat="server" /><br />
  <asp:Label ID="txtMessage" runat="server" /><br />
  User ID <asp:TextBox ID="txtID" runat="server" /><br />
  Password <asp:TextBox ID="txtPW" runat="server" TextMode="Password" /><br />
  <asp:Button ID="cmdOK" runat="server" Text="OK" />
  <asp:LinkButton ID="lnkHelp" runat="server" Text="Help" /><br />
  <asp:Label ID="lblStatus" runat="server" /><br />
  <asp:TextBox ID="txtDisclaimer" runat="server" TextMode="MultiLine" ReadOnly="true" /><br />
  <asp:CheckBox ID="chkDisclaimer" runat="server" Text="I agree to the terms and conditions above" />
</form>
</body>
</html>
