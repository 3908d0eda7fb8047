<%@ Page Language="C#" AutoEventWireup="false" Inherits="GALNOREX.TimeEntryPage" %>
<html>
<head><title>Time Card - Week View</title><script src="../suite.js"></script></head>
<body>
<form id="Form1" runat="server">
  <asp:Label ID="lblCompany" runat="server" /><br />
  <asp:DropDownList ID="cmbViewBy" runat="server" AutoPostBack="True"><asp:ListItem>Employee</asp:ListItem><asp:ListItem>Project</asp:ListItem><asp:ListItem>Vendor</asp:ListItem></asp:DropDownList>
  <asp:Label ID="lblEmpProj" runat="server" />
  <asp:TextBox ID="txtEmpProj" runat="server" AutoPostBack="True" />
  <asp:LinkButton ID="lstcmbEmp1" runat="server" Text="List" />
  <asp:LinkButton ID="LnkEmpProjFilters" runat="server" Text="Filters" />
  <asp:CheckBox ID="chkFilters" runat="server" Text="Filters" AutoPostBack="True" />
  <asp:CheckBox ID="chkSubmitted" runat="server" Text="Submitted only" /><br />
  <asp:DropDownList ID="cmbPeriod" runat="server"><asp:ListItem>Week</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="ddMonth" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="ddDay" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="ddYear" runat="server"><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem></asp:DropDownList>
  <asp:LinkButton ID="lnkPreviousDay" runat="server" Text="&lt;" />
  <asp:LinkButton ID="lnkToday" runat="server" Text="Today" />
  <asp:LinkButton ID="lnkNextDay" runat="server" Text="&gt;" />
  <asp:RadioButton ID="rViewBy2" runat="server" />
  <asp:Calendar ID="Calendar1" runat="server" />
  <asp:DropDownList ID="ddRows" runat="server" AutoPostBack="True"><asp:ListItem>10</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>50</asp:ListItem><asp:ListItem>100</asp:ListItem></asp:DropDownList>
  <asp:ImageButton ID="cmdPrevious" runat="server" AlternateText="Previous week" /><asp:LinkButton ID="lnkPrevious" runat="server" Text="Previous week" />
  <asp:ImageButton ID="cmdNext" runat="server" AlternateText="Next week" /><asp:LinkButton ID="lnkNext" runat="server" Text="Next week" />
  <asp:LinkButton ID="lnkLastTen" runat="server" Text="Last 50" />
  <asp:LinkButton ID="lnkFind" runat="server" Text="Find" />
  <asp:LinkButton ID="lnkHelp" runat="server" Text="Help" /><br />
  <asp:ImageButton ID="cmdRefresh" runat="server" AlternateText="Refresh" /><asp:LinkButton ID="lnkRefresh" runat="server" Text="Refresh" />
  <asp:ImageButton ID="cmdNew" runat="server" AlternateText="New" /><asp:LinkButton ID="lnkNew" runat="server" Text="New" />
  <asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" /><asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
  <asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="Update" /><asp:LinkButton ID="lnkUpdate" runat="server" Text="Update" />
  <asp:ImageButton ID="cmdDelete" runat="server" AlternateText="Delete" /><asp:LinkButton ID="lnkDelete" runat="server" Text="Delete" />
  <asp:ImageButton ID="cmdCancelAll" runat="server" AlternateText="Cancel" /><asp:LinkButton ID="lnkCancelAll" runat="server" Text="Cancel" />
  <asp:ImageButton ID="cmdSubmit" runat="server" AlternateText="Submit" /><asp:LinkButton ID="lnkSubmit" runat="server" Text="Submit" />
  <asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" /><asp:LinkButton ID="lnkPrint" runat="server" Text="Print" />
  <asp:LinkButton ID="lnkPrintTE" runat="server" Text="Print entry" />
  <asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" /><asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
  <br />
  <asp:TextBox ID="txtMsg" runat="server" ReadOnly="True" Text="No time entries for this week." />
  <asp:DataGrid ID="gridTE" runat="server" AutoGenerateColumns="False" ShowFooter="True" AllowSorting="True">
    <Columns>
      <asp:BoundColumn DataField="ID" HeaderText="ID" SortExpression="ID" />
      <asp:ButtonColumn CommandName="e1" Text="Open" />
      <asp:BoundColumn DataField="TEID1" Visible="False" />
      <asp:BoundColumn DataField="AC1" />
      <asp:BoundColumn DataField="HRS1" HeaderText="Hrs" />
      <asp:ButtonColumn CommandName="e2" Text="Open" />
      <asp:BoundColumn DataField="TEID2" Visible="False" />
      <asp:BoundColumn DataField="AC2" />
      <asp:BoundColumn DataField="HRS2" HeaderText="Hrs" />
      <asp:ButtonColumn CommandName="e3" Text="Open" />
      <asp:BoundColumn DataField="TEID3" Visible="False" />
      <asp:BoundColumn DataField="AC3" />
      <asp:BoundColumn DataField="HRS3" HeaderText="Hrs" />
      <asp:ButtonColumn CommandName="e4" Text="Open" />
      <asp:BoundColumn DataField="TEID4" Visible="False" />
      <asp:BoundColumn DataField="AC4" />
      <asp:BoundColumn DataField="HRS4" HeaderText="Hrs" />
      <asp:ButtonColumn CommandName="e5" Text="Open" />
      <asp:BoundColumn DataField="TEID5" Visible="False" />
      <asp:BoundColumn DataField="AC5" />
      <asp:BoundColumn DataField="HRS5" HeaderText="Hrs" />
      <asp:ButtonColumn CommandName="e6" Text="Open" />
      <asp:BoundColumn DataField="TEID6" Visible="False" />
      <asp:BoundColumn DataField="AC6" />
      <asp:BoundColumn DataField="HRS6" HeaderText="Hrs" />
      <asp:ButtonColumn CommandName="e7" Text="Open" />
      <asp:BoundColumn DataField="TEID7" Visible="False" />
      <asp:BoundColumn DataField="AC7" />
      <asp:BoundColumn DataField="HRS7" HeaderText="Hrs" />
      <asp:BoundColumn DataField="LineTotal" HeaderText="Total" />
    </Columns>
  </asp:DataGrid>
  <asp:Image ID="ImgCover" runat="server" AlternateText="" /><br />
  <asp:TextBox ID="txtTEID" runat="server" /><br />
  <asp:Label ID="lblEmpProj2" runat="server" />
  <asp:TextBox ID="txtEmpProj2" runat="server" AutoPostBack="True" />
  <asp:LinkButton ID="lstcmbEmp2" runat="server" Text="List" />
  <asp:LinkButton ID="lnkEmpProj2Filters" runat="server" Text="Filters" /><br />
  <asp:Label ID="lblProjectName" runat="server" /> <asp:TextBox ID="txtProjectName" runat="server" /><br />
  <asp:Label ID="lblActivityID" runat="server" /> <asp:TextBox ID="txtActivity" runat="server" />
  <asp:LinkButton ID="lstActivity" runat="server" Text="List" />
  <asp:LinkButton ID="lnkActivityFilters" runat="server" Text="Filters" /><br />
  Description <asp:TextBox ID="txtTEDescription" runat="server" /><br />
  Date <asp:DropDownList ID="ddMonth2" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="ddDay2" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="ddYear2" runat="server"><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem></asp:DropDownList>
  <asp:LinkButton ID="lnkPreviousDay2" runat="server" Text="&lt;" />
  <asp:LinkButton ID="lnkToday2" runat="server" Text="Today" />
  <asp:LinkButton ID="lnkNextDay2" runat="server" Text="&gt;" /><br />
  <asp:Label ID="Label1" runat="server" Text="Start" /> <asp:DropDownList ID="ddStartTime" runat="server" />
  <asp:Label ID="Label2" runat="server" Text="Stop" /> <asp:DropDownList ID="ddStopTime" runat="server" /><br />
  <asp:Label ID="lblaHours" runat="server" Text="Actual hours" /> <asp:TextBox ID="txtaHours" runat="server" />
  <asp:Label ID="lblTEHours" runat="server" Text="Billable hours" /> <asp:TextBox ID="txtTEHours" runat="server" /><br />
  <asp:Label ID="lblTEBillRate" runat="server" Text="Bill rate" /> <asp:TextBox ID="txtTEBillRate" runat="server" />
  <asp:Label ID="lblTECostRate" runat="server" Text="Cost rate" /> <asp:TextBox ID="txtTECostRate" runat="server" /><br />
  <asp:Label ID="lblTETax1" runat="server" Text="Tax 1" /> <asp:TextBox ID="txtTETax1" runat="server" />
  <asp:Label ID="lblTETax2" runat="server" Text="Tax 2" /> <asp:TextBox ID="txtTETax2" runat="server" />
  <asp:Label ID="lblTETax3" runat="server" Text="Tax 3" /> <asp:TextBox ID="txtTETax3" runat="server" /><br />
  <asp:CheckBox ID="chkBillable" runat="server" Text="Billable" />
  <asp:CheckBox ID="chkApproved" runat="server" Text="Approved" />
  <asp:CheckBox ID="chkOT" runat="server" Text="Overtime" />
  <asp:CheckBox ID="chkXtra" runat="server" Text="Extra work" />
  <asp:CheckBox ID="chkComp" runat="server" Text="Comp time" />
  <asp:CheckBox ID="chkBillStatus" runat="server" Text="Billed" />
  <asp:CheckBox ID="chkSubmit" runat="server" Text="Submitted" /><br />
  <asp:CheckBox ID="chkFlag1" runat="server" />
  <asp:CheckBox ID="chkFlag2" runat="server" />
  <asp:CheckBox ID="chkFlag3" runat="server" /><br />
  Memo <asp:TextBox ID="txtTEMemo" runat="server" TextMode="MultiLine" /><br />
  <asp:Label ID="lblOther1" runat="server" Text="Other" /> <asp:TextBox ID="txtTEOther1" runat="server" />
</form>
</body>
</html>
