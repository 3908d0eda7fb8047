<%@ Control Language="C#" AutoEventWireup="false" Inherits="GALNOREX.DORVEDOR_Payments.DateControl" %>
<asp:TextBox ID="txtDate" runat="server" Columns="10" />
