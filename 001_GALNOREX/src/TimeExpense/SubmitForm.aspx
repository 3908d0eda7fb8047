<%@ Page Language="C#" AutoEventWireup="false" Inherits="GALNOREX.SubmitForm" %>
<html>
<head><title>Submit</title></head>
<body>
<form id="Form1" runat="server">
  <asp:Label ID="lblMessage" runat="server" /><br />
  <asp:DataGrid ID="gridSubmit" runat="server" /><br />
  <asp:Button ID="cmdSubmit" runat="server" Text="Submit" />
  <asp:Button ID="cmdCancel" runat="server" Text="Cancel" />
</form>
</body>
</html>
