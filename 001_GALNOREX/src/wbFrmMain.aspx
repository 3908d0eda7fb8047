<%@ Page Language="C#" %>
<html>
<head><title>VelroVio Web Suite</title></head>
<body>
  <h3>VelroVio Web Suite</h3>
  <ul>
    <li><a href="Project/Project.aspx">Projects</a></li>
    <li><a href="TimeExpense/TC2.aspx">Time card</a></li>
    <li><a href="TimeExpense/SimpleTE.aspx">Simple time card</a></li>
    <li><a href="TimeExpense/EL1.aspx">Expense log</a></li>
    <li><a href="Billing/InvReview.aspx">Invoice review</a></li>
    <li><a href="DORVEDOR_Payments/Payment.aspx">Payments</a></li>
    <li><a href="Budget/Budget.aspx">Budget</a></li>
    <li><a href="ProjectControl2/projectcontrol.aspx">Project control</a></li>
    <li><a href="Reportstab.aspx">Reports</a></li>
    <li><a href="user_preferences.aspx">Preferences</a></li>
    <li><a href="wbFrmLogin.aspx">Log in again</a></li>
  </ul>
</body>
</html>
