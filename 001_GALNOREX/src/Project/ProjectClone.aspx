<%@ Page Language="C#" AutoEventWireup="false" Inherits="GALNOREX.ProjectClone" %>
<html>
<head><title>VelroVio Web Suite - Clone Project Control</title></head>
<body>
<form id="form1" runat="server">
  Project <asp:TextBox ID="txtProject" runat="server" /><br />
  Onto the projects of group <asp:DropDownList ID="ddProjectGroup" runat="server" /><br />
  <asp:Button ID="btnClone" runat="server" Text="Clone" />
</form>
</body>
</html>
