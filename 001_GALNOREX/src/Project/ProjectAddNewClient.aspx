<%@ Page Language="C#" AutoEventWireup="false" Inherits="GALNOREX.ProjectAddNewClient" %>
<html>
<head><title>New Client</title></head>
<body>
<form id="form1" runat="server">
  <asp:Panel ID="pnlAddNew" runat="server">
    <asp:Label ID="Label22" runat="server" Text="New Client" /><br />
    <asp:Label ID="Label26" runat="server" Text="Client ID:" /> <asp:TextBox ID="txtCliID" runat="server" /><br />
    <asp:Label ID="Label27" runat="server" Text="Company:" /> <asp:TextBox ID="txtCliCom" runat="server" /><br />
    <asp:Label ID="Label28" runat="server" Text="Manager:" /> <asp:TextBox ID="txtMangr" runat="server" />
    <asp:LinkButton ID="lnklistClient" runat="server" Text="List..." /><br />
    <asp:Label ID="Label29" runat="server" />
    <asp:ImageButton ID="cmdOk" runat="server" AlternateText="OK" /> <asp:LinkButton ID="lnkOk" runat="server" Text="OK" />
    <asp:ImageButton ID="cmdCancel" runat="server" AlternateText="Cancel" /> <asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" />
    <asp:ImageButton ID="cmdHelp" runat="server" AlternateText="Help" /> <asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
  </asp:Panel>
</form>
</body>
</html>
