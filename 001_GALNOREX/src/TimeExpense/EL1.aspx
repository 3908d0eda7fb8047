<%@ Page Language="C#" AutoEventWireup="false" Inherits="GALNOREX.ExpenseLogPage2" %>
<html>
<head><title>Expense Log</title><script src="../suite.js"></script></head>
<body>
<form id="Form1" runat="server">
  <asp:Label ID="lblCompany" runat="server" /><br />
  <asp:DropDownList ID="cmbViewBy" runat="server" AutoPostBack="True"><asp:ListItem>Employee</asp:ListItem><asp:ListItem>Project</asp:ListItem><asp:ListItem>Vendor</asp:ListItem></asp:DropDownList>
  <asp:Label ID="lblEmpProj" runat="server" />
  <asp:TextBox ID="txtEmpProj" runat="server" AutoPostBack="True" />
  <asp:LinkButton ID="EmployeeSelectLink" runat="server" Text="List" />
  <asp:LinkButton ID="LnkEmpProjFilters" runat="server" Text="Filters" />
  <asp:CheckBox ID="chkFilters" runat="server" Text="Filters" AutoPostBack="True" />
  <asp:CheckBox ID="chkSubmitted" runat="server" Text="Submitted only" /><br />
  <asp:DropDownList ID="cmbPeriod" runat="server"><asp:ListItem>Day</asp:ListItem><asp:ListItem>Week</asp:ListItem><asp:ListItem>Bi-Weekly</asp:ListItem><asp:ListItem>Month</asp:ListItem><asp:ListItem>Bi-Monthly</asp:ListItem><asp:ListItem>Semi-Monthly</asp:ListItem><asp:ListItem>Year</asp:ListItem><asp:ListItem>All</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="ddMonth" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="ddDay" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="ddYear" runat="server"><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem></asp:DropDownList>
  <asp:LinkButton ID="lnkPreviousDay" runat="server" Text="&lt;" />
  <asp:LinkButton ID="lnkToday" runat="server" Text="Today" />
  <asp:LinkButton ID="lnkNextDay" runat="server" Text="&gt;" />
  <asp:RadioButton ID="rViewBy2" runat="server" />
  <asp:Calendar ID="Calendar1" runat="server" />
  <asp:DropDownList ID="ddRows" runat="server" AutoPostBack="True"><asp:ListItem>10</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>50</asp:ListItem><asp:ListItem>100</asp:ListItem></asp:DropDownList>
  <asp:LinkButton ID="lnkTE" runat="server" />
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
  <asp:LinkButton ID="lnkPrintEL" runat="server" Text="Print expense" />
  <asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" /><asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
  <br />
  <asp:TextBox ID="txtMsg" runat="server" ReadOnly="True" Text="No expenses for this period." />
  <asp:DataGrid ID="gridEL" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True" AllowCustomPaging="True">
    <PagerStyle Mode="NumericPages" />
    <Columns>
      <asp:ButtonColumn CommandName="Select" Text="Open" />
      <asp:TemplateColumn>
        <HeaderTemplate><asp:CheckBox ID="chkSelectHeader" runat="server" /></HeaderTemplate>
        <ItemTemplate> <asp:CheckBox ID="chkSelected" runat="server" /></ItemTemplate>
      </asp:TemplateColumn>
      <asp:BoundColumn DataField="ELID" HeaderText="ID" />
      <asp:BoundColumn DataField="ELDate" HeaderText="Date" SortExpression="ELDate" DataFormatString="{0:d}" />
      <asp:BoundColumn DataField="ProjectID" HeaderText="Project" SortExpression="ProjectID" />
      <asp:BoundColumn DataField="EmployeeID" HeaderText="Employee" SortExpression="EmployeeID" />
      <asp:BoundColumn DataField="ExpID" HeaderText="Expense" SortExpression="ExpID" />
      <asp:BoundColumn DataField="ELUnits" HeaderText="Units" SortExpression="ELUnits" />
      <asp:BoundColumn DataField="ELCost" HeaderText="Cost" SortExpression="ELCost" />
      <asp:BoundColumn DataField="ELDescription" HeaderText="Description" SortExpression="ELDescription" />
      <asp:BoundColumn DataField="ELChgAmt" HeaderText="Amount" SortExpression="ELChgAmt" />
      <asp:BoundColumn DataField="ELBillable" HeaderText="Billable" SortExpression="ELBillable" DataFormatString="{0:'Yes';'Yes';'No'}" />
      <asp:BoundColumn DataField="ELPosted" HeaderText="Approved" SortExpression="ELPosted" DataFormatString="{0:'Yes';'Yes';'No'}" />
      <asp:BoundColumn DataField="ELBilled" HeaderText="Billed" SortExpression="ELBilled" />
      <asp:BoundColumn DataField="ELMemoFlag" HeaderText="Memo" DataFormatString="{0:'Yes';'Yes';'No'}" />
    </Columns>
  </asp:DataGrid>
  <asp:Image ID="ImgCover" runat="server" AlternateText="" /><br />
  <asp:TextBox ID="txtELID" runat="server" /><br />
  <asp:Label ID="lblEmpProj2" runat="server" />
  <asp:TextBox ID="txtEmpProj2" runat="server" AutoPostBack="True" />
  <asp:LinkButton ID="lstcmbEmp2" runat="server" Text="List" />
  <asp:LinkButton ID="lnkEmpProj2Filters" runat="server" Text="Filters" /><br />
  <asp:Label ID="lblProjectName" runat="server" /> <asp:TextBox ID="txtProjectName" runat="server" /><br />
  <asp:Label ID="lblExpenseID" runat="server" /> <asp:TextBox ID="txtExpense" runat="server" />
  <asp:LinkButton ID="lstExpense" runat="server" Text="List" />
  <asp:LinkButton ID="lnkExpenseFilters" runat="server" Text="Filters" /><br />
  Description <asp:TextBox ID="txtELDescription" runat="server" /><br />
  <asp:Label ID="lblTEDate" runat="server" Text="Date" /> <asp:DropDownList ID="ddMonth2" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="ddDay2" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="ddYear2" runat="server"><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem></asp:DropDownList>
  <asp:LinkButton ID="lnkPreviousDay2" runat="server" Text="&lt;" />
  <asp:LinkButton ID="lnkToday2" runat="server" Text="Today" />
  <asp:LinkButton ID="lnkNextDay2" runat="server" Text="&gt;" /><br />
  Units <asp:TextBox ID="txtUnits" runat="server" />
  Cost <asp:TextBox ID="txtCost" runat="server" />
  Markup % <asp:TextBox ID="txtMU" runat="server" />
  Amount <asp:TextBox ID="txtchgAmt" runat="server" /><br />
  <asp:Label ID="lblELTax1" runat="server" Text="Tax 1" /> <asp:TextBox ID="txtELTax1" runat="server" />
  <asp:Label ID="lblELTax2" runat="server" Text="Tax 2" /> <asp:TextBox ID="txtELTax2" runat="server" />
  <asp:Label ID="lblELTax3" runat="server" Text="Tax 3" /> <asp:TextBox ID="txtELTax3" runat="server" /><br />
  <asp:CheckBox ID="chkBillable" runat="server" Text="Billable" />
  <asp:CheckBox ID="chkApproved" runat="server" Text="Approved" />
  <asp:CheckBox ID="chkSubmit" runat="server" Text="Submitted" />
  <asp:CheckBox ID="chkReimb" runat="server" Text="Reimbursable" />
  <asp:CheckBox ID="chkPaid" runat="server" Text="Paid" /><br />
  Memo <asp:TextBox ID="txtELMemo" runat="server" TextMode="MultiLine" />
</form>
</body>
</html>
