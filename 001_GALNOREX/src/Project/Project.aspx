<%@ Page Language="C#" AutoEventWireup="false" Inherits="GALNOREX.Project" %>
<html>
<head><title>Projects</title><script src="../suite.js"></script></head>
<body>
<form id="Form1" runat="server">
  <asp:DataGrid ID="gridProject" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowCustomPaging="True" AllowSorting="True" PageSize="10">
    <PagerStyle Mode="NumericPages" />
    <Columns>
      <asp:ButtonColumn CommandName="Select" Text="Select" />
      <asp:BoundColumn DataField="ProjectID" HeaderText="Project ID:" SortExpression="ProjectID" />
      <asp:BoundColumn DataField="ProjectName" HeaderText="Name" SortExpression="ProjectName" />
      <asp:BoundColumn DataField="ClientID" HeaderText="Client" SortExpression="ClientID" />
      <asp:BoundColumn DataField="EmployeeID" HeaderText="Manager" SortExpression="EmployeeID" />
      <asp:BoundColumn DataField="ProjectStatus" HeaderText="Status" SortExpression="ProjectStatus" />
      <asp:BoundColumn DataField="LastUpdated" HeaderText="Last Updated" />
    </Columns>
  </asp:DataGrid>
  <asp:Panel ID="btnGeneral" runat="server" />
  <asp:Panel ID="btnBilling" runat="server" />
  <asp:Panel ID="btnAccount" runat="server" />
  <asp:Panel ID="btnOptions" runat="server" />
  <asp:LinkButton ID="lnkProjHistory" runat="server" Text="History" />
  <asp:Panel ID="pnlTab" runat="server" />
  <asp:TextBox ID="HiddenField1" runat="server" style="display:none" />
  Panel <asp:TextBox ID="PanelTextBox" runat="server" />
  Client when opened <asp:TextBox ID="txtTemp" runat="server" />
  <asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
  <asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" />
  <asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
  <asp:LinkButton ID="lnkPrint" runat="server" Text="Print" />
  <asp:LinkButton ID="lnkDelete" runat="server" Text="Delete" />
  <asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" />
  <asp:ImageButton ID="cmdCancel" runat="server" AlternateText="Cancel" />
  <asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" />
  <asp:ImageButton ID="cmdDelete" runat="server" AlternateText="Delete" />
  <asp:LinkButton ID="lnkNew" runat="server" Text="New" />
  <asp:ImageButton ID="cmdNew" runat="server" AlternateText="New" />
  <asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
  <asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" />
  <asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="Update" />
  <asp:LinkButton ID="lnkUpdate" runat="server" Text="Update" />
  <asp:ImageButton ID="cmdHelp" runat="server" AlternateText="Help" />
  <asp:Button ID="cmdFind" runat="server" Text="Find" />
  <asp:TextBox ID="txtFind" runat="server" />
  <asp:Label ID="Label1" runat="server" />
  <asp:LinkButton ID="lnkClone" runat="server" Text="Clone" />
  <asp:ImageButton ID="cmdClone" runat="server" AlternateText="Clone" />
  <asp:LinkButton ID="lnkGroup" runat="server" Text="Groups" />
  <asp:ImageButton ID="cmdGroup" runat="server" AlternateText="Groups" />
  <asp:Label ID="Label2" runat="server" />
  Rows <asp:DropDownList ID="ddRows" runat="server" AutoPostBack="True"><asp:ListItem Selected="True">10</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>50</asp:ListItem><asp:ListItem>100</asp:ListItem></asp:DropDownList>
  <asp:CheckBox ID="chkFilters" runat="server" Text="Filters" /><br />
  <asp:Panel ID="pnlBottom" runat="server" />
  <asp:Label ID="lblProject" runat="server" Text="Project Id" /> <asp:TextBox ID="IdTextBox" runat="server" />
  <asp:Label ID="lblProjCode" runat="server" Text="Project Code" /> <asp:TextBox ID="txtCode" runat="server" />
  <asp:Label ID="lblProjPhase" runat="server" Text="Project Phase" /> <asp:TextBox ID="txtPhase" runat="server" />
  Status <asp:DropDownList ID="cmbStatus" runat="server"><asp:ListItem>Active</asp:ListItem><asp:ListItem>InActive</asp:ListItem><asp:ListItem>Main</asp:ListItem><asp:ListItem>Archived</asp:ListItem></asp:DropDownList><br />
  Name <asp:TextBox ID="txtName" runat="server" /><br />
  Client <asp:TextBox ID="txtClientAjax" runat="server" /> <asp:LinkButton ID="lnklistClient" runat="server" Text="Client List..." /> <asp:LinkButton ID="lnk_onflyClient" runat="server" Text="New Client..." />
  Manager <asp:TextBox ID="txtMangr" runat="server" /> <asp:LinkButton ID="listlinkMgr" runat="server" Text="Manager List..." /><br />
  Street <asp:TextBox ID="txtStreet" runat="server" /> <asp:Label ID="lblStreet2" runat="server" Text="Street 2" /> <asp:TextBox ID="txtStreet2" runat="server" />
  <asp:CheckBox ID="ChkSameasClient" runat="server" Text="Address same as client" /><br />
  City <asp:TextBox ID="txtCity" runat="server" /> <asp:Label ID="lblProjState" runat="server" Text="State" /> <asp:TextBox ID="txtState" runat="server" /> <asp:Label ID="lblProjZip" runat="server" Text="Zip" /> <asp:TextBox ID="ZipTextBox" runat="server" /> Country <asp:TextBox ID="txtCountry" runat="server" /><br />
  PO number <asp:TextBox ID="txtPONumber" runat="server" /><br />
  <asp:Label ID="lblProjOther1" runat="server" Text="Custom 1:" /> <asp:TextBox ID="txtOther1" runat="server" /> <asp:Label ID="lblProjOther2" runat="server" Text="Custom 2:" /> <asp:TextBox ID="txtOther2" runat="server" />
  <asp:Label ID="lblProjOther3" runat="server" Text="Custom 3:" /> <asp:TextBox ID="txtOther3" runat="server" /> <asp:Label ID="lblProjOther4" runat="server" Text="Custom 4:" /> <asp:TextBox ID="txtOther4" runat="server" /><br />
  <asp:Label ID="lblProjOther5" runat="server" Text="Custom 5:" /> <asp:TextBox ID="txtOther5" runat="server" /> <asp:Label ID="lblProjOther6" runat="server" Text="Custom 6:" /> <asp:TextBox ID="txtOther6" runat="server" /> <asp:Label ID="lblProjOther7" runat="server" Text="Custom 7:" /> <asp:TextBox ID="txtOther7" runat="server" /><br />
  Memo <asp:TextBox ID="txtMemo" runat="server" TextMode="MultiLine" /><br />
  <asp:Panel ID="Panel4" runat="server" />
  Contract type <asp:DropDownList ID="cmbContractType" runat="server"><asp:ListItem>Hourly</asp:ListItem><asp:ListItem>Fixed</asp:ListItem><asp:ListItem>Recurring</asp:ListItem><asp:ListItem>Recurring With Cap</asp:ListItem><asp:ListItem>Recurring + Expense</asp:ListItem><asp:ListItem>Percentage</asp:ListItem><asp:ListItem>Hourly Not to Exceed</asp:ListItem><asp:ListItem>Marketing</asp:ListItem><asp:ListItem>Overhead</asp:ListItem></asp:DropDownList> Contract amount <asp:TextBox ID="txtContractAmt" runat="server" />
  <asp:Label ID="lblProjSettelement" runat="server" /> <asp:TextBox ID="txtProjectSettelementAmt" runat="server" /><br />
  Labor amount <asp:TextBox ID="txtLaborAmt" runat="server" /> Expense amount <asp:TextBox ID="txtExpAmt" runat="server" /> Retainer <asp:TextBox ID="mskRetainerAmt" runat="server" /><br />
  Start date <asp:DropDownList ID="cmbStartDay" runat="server"><asp:ListItem>DD</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="cmbStartMonth" runat="server"><asp:ListItem>MM</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="cmbStartYear" runat="server"><asp:ListItem>YYYY</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem><asp:ListItem>2041</asp:ListItem><asp:ListItem>2042</asp:ListItem><asp:ListItem>2043</asp:ListItem><asp:ListItem>2044</asp:ListItem><asp:ListItem>2045</asp:ListItem><asp:ListItem>2046</asp:ListItem><asp:ListItem>2047</asp:ListItem><asp:ListItem>2048</asp:ListItem><asp:ListItem>2049</asp:ListItem><asp:ListItem>2050</asp:ListItem></asp:DropDownList>
  <asp:Label ID="lblProjDueDate" runat="server" Text="Due Date:" /> <asp:DropDownList ID="cmbDDDay" runat="server"><asp:ListItem>DD</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="cmbDDMonth" runat="server"><asp:ListItem>MM</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList>
  <asp:DropDownList ID="cmbDDYear" runat="server"><asp:ListItem>YYYY</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem><asp:ListItem>2041</asp:ListItem><asp:ListItem>2042</asp:ListItem><asp:ListItem>2043</asp:ListItem><asp:ListItem>2044</asp:ListItem><asp:ListItem>2045</asp:ListItem><asp:ListItem>2046</asp:ListItem><asp:ListItem>2047</asp:ListItem><asp:ListItem>2048</asp:ListItem><asp:ListItem>2049</asp:ListItem><asp:ListItem>2050</asp:ListItem></asp:DropDownList>
  Percent complete <asp:TextBox ID="txtProjPercentComplete" runat="server" /><br />
  Terms <asp:DropDownList ID="ddProjectTerm" runat="server"></asp:DropDownList> Currency <asp:DropDownList ID="ddProjectCurrency" runat="server"></asp:DropDownList><br />
  <asp:Label ID="lblProjMST" runat="server" Text="Main Service Tax:" /> <asp:TextBox ID="MainServiceTax" runat="server" /> <asp:Label ID="lblProjMET" runat="server" Text="Main Expense Tax:" /> <asp:TextBox ID="MainExpenseTax" runat="server" /> <asp:CheckBox ID="chkTaxExempted" runat="server" Text="Tax exempt" /><br />
  Interest days <asp:TextBox ID="txtInterestDays" runat="server" /> Monthly interest rate <asp:TextBox ID="txtInterestMonthly" runat="server" /><br />
  <asp:Panel ID="Panel1" runat="server" />
  Recurring amount <asp:TextBox ID="mskRecurring" runat="server" /> Frequency <asp:DropDownList ID="cmbFreq" runat="server"><asp:ListItem>None</asp:ListItem><asp:ListItem>Weekly</asp:ListItem><asp:ListItem>Monthly</asp:ListItem><asp:ListItem>Quarterly</asp:ListItem><asp:ListItem>Yearly</asp:ListItem></asp:DropDownList><br />
  Invoice type <asp:TextBox ID="lblInvType" runat="server" /> Invoice file <asp:TextBox ID="txtInvFile" runat="server" /><br />
  Joint invoice type <asp:TextBox ID="lblJointType" runat="server" /> Joint invoice file <asp:TextBox ID="txtJointFile" runat="server" /><br />
  Statement type <asp:TextBox ID="lblStatType" runat="server" /> Statement file <asp:TextBox ID="txtStatFile" runat="server" /><br />
  Manual invoice type <asp:TextBox ID="lblMIType" runat="server" /> Manual invoice file <asp:TextBox ID="txtMIFile" runat="server" /><br />
  Budget <asp:DropDownList ID="cmbBudget" runat="server" DataValueField="BudgetID" DataTextField="myText"></asp:DropDownList>
  Fee schedule <asp:DropDownList ID="FsDropDown2" runat="server" DataValueField="FSID" DataTextField="myText"></asp:DropDownList>
  Fee schedule 2 <asp:DropDownList ID="DueFsDropDown2" runat="server" DataValueField="FSID" DataTextField="myText"></asp:DropDownList>
  Expense fee schedule <asp:DropDownList ID="cmbFSExp2" runat="server" DataValueField="FSExpID" DataTextField="myText"></asp:DropDownList><br />
  Contact <asp:DropDownList ID="cmbContact2" runat="server" DataValueField="CliConID" DataTextField="myText"></asp:DropDownList> Profile code <asp:TextBox ID="txtProfileCode" runat="server" /><br />
  <asp:Panel ID="Panel2" runat="server" />
  Total amount billed <asp:TextBox ID="lblTotAmtBilled" runat="server" /> Gross billed <asp:TextBox ID="lblGrossBilled" runat="server" /> Net billed <asp:TextBox ID="lblBillAmt" runat="server" /><br />
  Service amount billed to date <asp:TextBox ID="lblServiceAmtBilledToDt" runat="server" /> Expense amount billed to date <asp:TextBox ID="lblExpenseAmtBilledToDt" runat="server" /><br />
  Earned value <asp:TextBox ID="lblEarnedValue" runat="server" /> Earned value % <asp:TextBox ID="lblEarnedValuePercent" runat="server" /><br />
  Labor cost <asp:TextBox ID="lblNetLaborCost" runat="server" /> Extra labor cost <asp:TextBox ID="lblExtraLaborCost" runat="server" /> Total labor cost <asp:TextBox ID="lblTotLbrCostAmt" runat="server" /><br />
  Non-reimbursable expense cost <asp:TextBox ID="lblNonReimbExpCost" runat="server" /> Reimbursable expense cost <asp:TextBox ID="lblReimbExpCost" runat="server" /> Total expense cost <asp:TextBox ID="lblTotExpCostAmt" runat="server" /><br />
  Total cost <asp:TextBox ID="lblTotalCost" runat="server" /><br />
  Total actual hours <asp:TextBox ID="LblTotalAHours" runat="server" /> Total billable hours <asp:TextBox ID="LblTotalBHours" runat="server" /><br />
  Labor bill amount <asp:TextBox ID="lblNetLaborBillAmt" runat="server" /> Extra labor bill amount <asp:TextBox ID="lblExtraLaborAmt" runat="server" /> Total labor bill amount <asp:TextBox ID="lblTotLbrBillAmt" runat="server" /><br />
  Total expense bill amount <asp:TextBox ID="lblTotExpBillAmt" runat="server" /> Total amount billable <asp:TextBox ID="lblTotAmtBillable" runat="server" /><br />
  Total amount paid <asp:TextBox ID="lblTotAmtPaid" runat="server" /> Total amount owed <asp:TextBox ID="lblTotalAmtOwed" runat="server" /><br />
  <asp:Label ID="Label71" runat="server" Text="Project Retainer Paid:" /> <asp:TextBox ID="lblRetainerPaid" runat="server" /> Retainer used <asp:TextBox ID="lblRetUsed" runat="server" /> <asp:Label ID="Label64" runat="server" Text="Project Retainer Avail:" /> <asp:TextBox ID="lblProjRetainerAvl" runat="server" /><br />
  Client retainer available <asp:TextBox ID="lblCliRetainerAvl" runat="server" /><br />
  <asp:ImageButton ID="btnPrint" runat="server" AlternateText="Print Account Summary" />
  <asp:LinkButton ID="Linkbutton1" runat="server" Text="Print Account Summary" />
  <asp:Panel ID="Panel3" runat="server" />
  <asp:CheckBox ID="chkProjectIsPhase" runat="server" /> <asp:TextBox ID="txtProjPhase" runat="server" /> <asp:LinkButton ID="lstProject" runat="server" Text="Project List..." /> <asp:DropDownList ID="cmbParentProjectID2" runat="server"></asp:DropDownList><br />
  <asp:Label ID="Label77" runat="server" /> <asp:TextBox ID="txtPhasePercent" runat="server" /> Phase description <asp:TextBox ID="txtPhaseDescription" runat="server" /><br />
  <asp:CheckBox ID="chkProjectMemo" runat="server" />
  <asp:CheckBox ID="chkAlwaysShowBR" runat="server" Text="Always show in bill review" />
  <asp:CheckBox ID="chkJoint_Invoice" runat="server" Text="Joint invoice" />
  <asp:CheckBox ID="chkEmail_Invoice" runat="server" Text="E-mail invoice" /><br />
  <asp:CheckBox ID="chkautoappTE" runat="server" Text="Auto approve time entries" />
  <asp:CheckBox ID="chkautoappEL" runat="server" Text="Auto approve expenses" />
  <asp:CheckBox ID="chkSkipTEEval" runat="server" Text="Skip time entry evaluation" />
  <asp:CheckBox ID="chkSkipELEval" runat="server" Text="Skip expense evaluation" /><br />
  <asp:CheckBox ID="chkUseEmpfromBudg" runat="server" Text="Employees from budget only" />
  <asp:CheckBox ID="chkUse_ACfromBudgetOnly" runat="server" Text="Activities from budget only" />
  <asp:CheckBox ID="chkUse_ECfromBudgetOnly" runat="server" Text="Expenses from budget only" />
  <asp:CheckBox ID="chkACRateSwitch" runat="server" Text="Activity rate switch" /><br />
  <asp:CheckBox ID="chkUnPostTEEL" runat="server" Text="Prevent time and expense entry" />
  <asp:CheckBox ID="chkStopatLimit" runat="server" Text="Stop at contract limit" />
  <asp:CheckBox ID="chkCtrlHrs" runat="server" Text="Stop at assigned hours" />
  <asp:CheckBox ID="chkCtrlUnits" runat="server" Text="Stop at assigned units" /><br />
  <asp:Label ID="Label4" runat="server" />
  <asp:Label ID="Label3" runat="server" />
  <asp:Label ID="Label5" runat="server" />
  <asp:Label ID="Label6" runat="server" />
  <asp:Label ID="Label11" runat="server" />
  <asp:Label ID="Label12" runat="server" />
  <asp:Label ID="Label13" runat="server" />
  <asp:Label ID="Label7" runat="server" />
  <asp:Label ID="Label14" runat="server" />
  <asp:Label ID="Label15" runat="server" />
  <asp:Label ID="Label16" runat="server" />
  <asp:Label ID="Label17" runat="server" />
  <asp:Label ID="Label18" runat="server" />
  <asp:Label ID="Label89" runat="server" />
  <asp:Label ID="Label20" runat="server" />
  <asp:Label ID="Label21" runat="server" />
  <asp:Label ID="Label23" runat="server" />
  <asp:Label ID="Label8" runat="server" />
  <asp:Label ID="Label30" runat="server" />
  <asp:Label ID="Label31" runat="server" />
  <asp:Label ID="Label25" runat="server" />
  <asp:Label ID="Label24" runat="server" />
  <asp:Label ID="Label9" runat="server" />
  <asp:Label ID="Label51" runat="server" />
  <asp:Label ID="Label10" runat="server" />
  <asp:Label ID="Label19" runat="server" />
  <asp:Label ID="Label22" runat="server" />
  <asp:Label ID="Label26" runat="server" />
  <asp:Label ID="Label27" runat="server" />
  <asp:Label ID="Label28" runat="server" />
  <asp:Label ID="Label29" runat="server" />
  <asp:Label ID="Label32" runat="server" />
  <asp:Label ID="Label33" runat="server" />
  <asp:Label ID="Label34" runat="server" />
  <asp:Label ID="Label35" runat="server" />
  <asp:Label ID="Label36" runat="server" />
  <asp:Label ID="Label37" runat="server" />
  <asp:Label ID="Label38" runat="server" />
  <asp:Label ID="Label39" runat="server" />
  <asp:Label ID="Label40" runat="server" />
  <asp:Label ID="Label41" runat="server" />
  <asp:Label ID="Label42" runat="server" />
  <asp:Label ID="Label43" runat="server" />
  <asp:Label ID="Label44" runat="server" />
  <asp:Label ID="Label45" runat="server" />
  <asp:Label ID="Label46" runat="server" />
  <asp:Label ID="Label47" runat="server" />
  <asp:Label ID="Label48" runat="server" />
  <asp:Label ID="Label49" runat="server" />
  <asp:Label ID="Label50" runat="server" />
  <asp:Label ID="Label52" runat="server" />
  <asp:Label ID="Label53" runat="server" />
  <asp:Label ID="Label54" runat="server" />
  <asp:Label ID="Label55" runat="server" />
  <asp:Label ID="Label56" runat="server" />
  <asp:Label ID="Label57" runat="server" />
  <asp:Label ID="Label58" runat="server" />
  <asp:Label ID="Label59" runat="server" />
  <asp:Label ID="Label60" runat="server" />
  <asp:Label ID="Label61" runat="server" />
  <asp:Label ID="Label62" runat="server" />
  <asp:Label ID="Label63" runat="server" />
  <asp:Label ID="Label65" runat="server" />
  <asp:Label ID="Label66" runat="server" />
  <asp:Label ID="Label67" runat="server" />
  <asp:Label ID="Label68" runat="server" />
  <asp:Label ID="Label69" runat="server" />
  <asp:Label ID="Label70" runat="server" />
  <asp:Label ID="Label72" runat="server" />
  <asp:Label ID="Label73" runat="server" />
  <asp:Label ID="Label74" runat="server" />
  <asp:Label ID="Label75" runat="server" />
  <asp:Label ID="Label76" runat="server" />
  <asp:Label ID="Label78" runat="server" />
  <asp:Label ID="Label79" runat="server" />
  <asp:Label ID="Label80" runat="server" />
  <asp:Label ID="Label81" runat="server" />
  <asp:Label ID="Label82" runat="server" />
  <asp:Label ID="Label83" runat="server" />
  <asp:Label ID="Label84" runat="server" />
  <asp:Label ID="Label85" runat="server" />
  <asp:Label ID="Label86" runat="server" />
  <asp:Label ID="Label87" runat="server" />
  <asp:Label ID="Label88" runat="server" />
</form>
</body>
</html>
