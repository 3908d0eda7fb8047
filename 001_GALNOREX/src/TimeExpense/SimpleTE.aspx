<%@ Page Language="C#" AutoEventWireup="false" Inherits="GALNOREX.TimeExpense_SimpleTE" %>
<html>
<head><title>Simple Time Card</title><script src="../suite.js"></script></head>
<body>
<form id="form1" runat="server">
  <asp:DropDownList ID="cmbViewBy" runat="server" AutoPostBack="True"><asp:ListItem>Employee</asp:ListItem><asp:ListItem>Vendor</asp:ListItem></asp:DropDownList>
  <asp:Label ID="lblEmpProj" runat="server" />
  <asp:TextBox ID="txtEmpProj" runat="server" AutoPostBack="True" />
  <asp:LinkButton ID="lstcmbEmp1" runat="server" Text="List" />
  <asp:LinkButton ID="LnkEmpProjFilters" runat="server" Text="Filters" />
  <asp:CheckBox ID="chkFilters" runat="server" Text="Filters" /><br />
  <asp:DropDownList ID="cmbPeriod" runat="server"><asp:ListItem>Week</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="ddMonth" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="ddDay" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="ddYear" runat="server"><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem></asp:DropDownList>
  <asp:LinkButton ID="lnkPreviousDay" runat="server" Text="&lt;" />
  <asp:LinkButton ID="lnkToday" runat="server" Text="Today" />
  <asp:LinkButton ID="lnkNextDay" runat="server" Text="&gt;" />
  <asp:Calendar ID="Calendar1" runat="server" />
  <asp:ImageButton ID="cmdRefresh" runat="server" AlternateText="Refresh" />
  <asp:ImageButton ID="cmdPrevious" runat="server" AlternateText="Previous week" /><asp:LinkButton ID="lnkPrevious" runat="server" Text="Previous week" />
  <asp:ImageButton ID="cmdNext" runat="server" AlternateText="Next week" /><asp:LinkButton ID="lnkNext" runat="server" Text="Next week" />
  <asp:LinkButton ID="lnkHelp" runat="server" Text="Help" /><br />
  <asp:ImageButton ID="cmdNew" runat="server" AlternateText="Add row" /><asp:LinkButton ID="lnkNew" runat="server" Text="Add row" />
  <asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" /><asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
  <asp:ImageButton ID="cmdSubmit" runat="server" AlternateText="Submit" /><asp:LinkButton ID="lnkSubmit" runat="server" Text="Submit" />
  <asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" /><asp:LinkButton ID="lnkPrint" runat="server" Text="Print" />
  <asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" /><asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
  <asp:LinkButton ID="lstProject" runat="server" Text="Projects" />
  <asp:LinkButton ID="lstActivity" runat="server" Text="Activities" /><br />
  <asp:TextBox ID="txtMsg" runat="server" ReadOnly="True" Text="Choose an employee." />
  <asp:GridView ID="gridTESimple" runat="server" AutoGenerateColumns="False" ShowFooter="True">
    <Columns>
      <asp:TemplateField HeaderText="Project"><ItemTemplate><asp:TextBox ID="txtProjectID" runat="server" Text='<%# Eval("ProjectID") %>' /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Activity"><ItemTemplate><asp:TextBox ID="txtActivityID" runat="server" Text='<%# Eval("ActivityID") %>' /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Description"><ItemTemplate><asp:TextBox ID="txtTEDescription" runat="server" Text='<%# Eval("TEDescription") %>' /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText=""><ItemTemplate><asp:TextBox ID="H0" runat="server" Text='<%# Eval("H0") %>' /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText=""><ItemTemplate><asp:TextBox ID="H1" runat="server" Text='<%# Eval("H1") %>' /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText=""><ItemTemplate><asp:TextBox ID="H2" runat="server" Text='<%# Eval("H2") %>' /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText=""><ItemTemplate><asp:TextBox ID="H3" runat="server" Text='<%# Eval("H3") %>' /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText=""><ItemTemplate><asp:TextBox ID="H4" runat="server" Text='<%# Eval("H4") %>' /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText=""><ItemTemplate><asp:TextBox ID="H5" runat="server" Text='<%# Eval("H5") %>' /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText=""><ItemTemplate><asp:TextBox ID="H6" runat="server" Text='<%# Eval("H6") %>' /></ItemTemplate></asp:TemplateField>
      <asp:BoundField DataField="RowTotal" HeaderText="Total" />
    </Columns>
  </asp:GridView>
</form>
</body>
</html>
