''' <summary>
''' Serves a reports menu page whose link buttons either open a category's report selection or
''' launch one named report. Each load first compares the session's stored ID with the current
''' session ID and ends the response with an expiry message when they differ, so nothing else runs
''' for a stale session. On the first request only, link captions are built from custom terms held
''' in session. Every load then runs the security routine, which disables whole categories of links
''' based on session permission flags. Click handlers pass a fixed category key to
''' gp_OpenReportSelection or a fixed report name to gp_OpenReport, along with the session and page,
''' so the session is the state every step shares.
''' </summary>
Public Class ReportsNavigator
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' The designer-generated InitializeComponent has an empty body, so Init does no setup of its
    ''' own and all page work happens in Page_Load.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Order matters here: the session check must come first because Response.End stops the
    ''' request. Captions are set only on the first request. The security routine runs on every
    ''' request, including postbacks, so a link disabled for the user is disabled again each time
    ''' the page is processed.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("ID") <> Session.SessionID Then
            ' Session("ID") is expected to hold the SessionID recorded for this user's session; a
            ' value from another session, or none at all, does not match, and the page is treated
            ' as expired with scroll restoration turned off.
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            ' Ending the response here means no caption setup, no security pass and no click
            ' handler runs for this request; the browser only gets the expiry message.
            Response.End()
        End If

        ' Captions are written only when the page is first shown; on postbacks they are not
        ' reassigned, so they keep whatever text the controls restore from the previous request.
        If Me.Page.IsPostBack = False Then

         
            ' Captions show the customer's own term while the click handler still asks for a fixed
            ' report name; for example, if EC_CustomLabel holds "Cost", this link reads "Cost Fee
            ' Schedule" but its click opens "Expense Fee Schedule".
            LinkButton2.Text = Session("EC_CustomLabel") & " Fee Schedule"
          
            ' The & operator turns a missing session value into an empty string, so without
            ' gs_Project_CusLabels_0 this caption reads "Staff Performance by " rather than
            ' failing.
            LinkButton9.Text = "Staff Performance " & "by " & Session("gs_Project_CusLabels_0")

            ' Unlike the other captions, this one calls ToString on the session value, so
            ' CompanyCustomLabel must be present in session; a missing value raises an exception
            ' instead of yielding empty text.
            LinkCompany.Text = Session("CompanyCustomLabel").ToString & " Reports"
            LinkExpense.Text = Session("EC_CustomLabel") & " Reports"

            ' The three expense-code links share the expense term; their clicks request the
            ' Billable, NonBillable and plain code lists by fixed names.
            Linkbutton39.Text = Session("EC_CustomLabel") & " Code Master File(Billable)"
            Linkbutton40.Text = Session("EC_CustomLabel") & " Code Master File(NonBillable)"
            Linkbutton41.Text = Session("EC_CustomLabel") & " Codes"

            ' Each "More ... Reports..." link opens the same selection list as its category
            ' heading link, so both captions use the same term.
            LinkMoreExpense.Text = "More " & Session("EC_CustomLabel") & " Reports... "


            LinkEmployee.Text = Session("gs_Employee_CusLabels_0") & " Reports"

            ' The four time card captions differ only by period suffix; each maps to its own
            ' report name in the click handlers below.
            Linkbutton12.Text = Session("gs_Employee_CusLabels_0") & " Time Card Summary"
            Linkbutton13.Text = Session("gs_Employee_CusLabels_0") & " Time Card Summary" & "(Weekly)"
            Linkbutton14.Text = Session("gs_Employee_CusLabels_0") & "  Time Card Summary" & "(Bi-Weekly)"
            Linkbutton16.Text = Session("gs_Employee_CusLabels_0") & "  Time Card Summary" & "(Monthly)"
            ' Combines two custom terms: an employee term "Staff" and an expense term "Cost" give
            ' "Staff Cost Report ", while the click still opens "Employee Expense Report".
            Linkbutton17.Text = Session("gs_Employee_CusLabels_0") & " " & Session("EC_CustomLabel") & " Report "
            LinkMoreEmployee.Text = "More " & Session("gs_Employee_CusLabels_0") & " Reports... "

            ' Although these links sit in the billing group for security, their captions use the
            ' project and employee terms.
            Linkbutton20.Text = Session("gs_Project_CusLabels_0") & " Manager Billing Analysis"
            Linkbutton23.Text = Session("gs_Employee_CusLabels_0") & " Default Bill Rates"

            Linkbutton21.Text = "Write-Up,Write-Down Report by " & Session("gs_Project_CusLabels_0") & "(Summary)"
            ' Activity captions come from Activity_CustomLabel; the aging and payment links
            ' receive no caption from this method.
            LinkActivity.Text = Session("Activity_CustomLabel") & " Reports"

            Linkbutton34.Text = Session("Activity_CustomLabel") & " Codes Master File(NonBillable)"
            Linkbutton33.Text = Session("Activity_CustomLabel") & " Codes Master File(Billable)"

            Linkbutton35.Text = Session("Activity_CustomLabel") & " By Project(Detail)"

            LinkMoreActivity.Text = "More " & Session("Activity_CustomLabel") & " Reports... "

            ' Project links form the largest group; each caption here has a matching fixed report
            ' name in its click handler, and all are disabled together in the project security
            ' block.
            LinkProject.Text = Session("gs_Project_CusLabels_0") & " Reports"

            Linkbutton45.Text = Session("gs_Project_CusLabels_0") & " Billing Schedule"
            Linkbutton46.Text = Session("gs_Project_CusLabels_0") & " Budget Comparison"

            Linkbutton49.Text = Session("gs_Project_CusLabels_0") & " Management Report"
            Linkbutton50.Text = Session("gs_Project_CusLabels_0") & " Master File (List)"

            Linkbutton43.Text = Session("gs_Project_CusLabels_0") & " Summary by Activity"
            Linkbutton42.Text = Session("gs_Project_CusLabels_0") & " Time and Expenses"
            Linkbutton52.Text = Session("gs_Project_CusLabels_0") & " Time Records"
            Linkbutton53.Text = Session("gs_Project_CusLabels_0") & " Expense Records"

            LinkMoreProject.Text = "More " & Session("gs_Project_CusLabels_0") & " Reports... "


            ' Client captions use Client_CustomLabel for the heading, both master file links and
            ' the More link.
            LinkClient.Text = Session("Client_CustomLabel") & " Reports"

            Linkbutton25.Text = Session("Client_CustomLabel") & " Master File(List)"

            Linkbutton26.Text = Session("Client_CustomLabel") & " Master File(Details)"

            LinkMoreClient.Text = "More " & Session("Client_CustomLabel") & " Reports... "


        End If

        '---------------------------------------------------------------------------------
        fp_ImplementMainSecurity()
    End Sub

    ''' <summary>
    ''' The heading and More links of a category pass the same key to gp_OpenReportSelection, so a
    ''' new category needs its key used in both handlers.
    ''' </summary>
    Private Sub LinkCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkCompany.Click
        gp_OpenReportSelection("company_ReportItems", Session, Me.Page)
    End Sub

    Private Sub LinkEmployee_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkEmployee.Click
        gp_OpenReportSelection("employee_ReportItems", Session, Me.Page)
    End Sub

    ''' <summary>
    ''' Only ever sets Enabled to False, never True, so a link stays in its initial state unless one
    ''' of its category's checks trips. Each category block is independent, so losing one category's
    ''' permission leaves the other categories' links usable.
    ''' </summary>
    Private Sub fp_ImplementMainSecurity()
        ' With gb_SecurityOn False every link is left as it is; in a VB late-bound comparison a
        ' missing session value compares equal to False, so an absent flag also skips all checks.
        If Session("gb_SecurityOn") = False Then Exit Sub 'If security is disabled by siteAdmin then exit from this procedure and do not check any security for the user

        ' A category is disabled when any of three flags is False: the category flag, the overall
        ' REPORTS flag, or the read flag. For example, giCompanyReports True, MainSecurity_REPORTS
        ' True and giAllowRead False still disables every company link. Or evaluates all three
        ' operands, and a missing flag counts as False here.
        If Session("giCompanyReports") = False Or Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Then
            LinkCompany.Enabled = False
            LinkMoreCompany.Enabled = False
            LinkButton2.Enabled = False
            LinkButton5.Enabled = False
            LinkButton1.Enabled = False
            LinkButton4.Enabled = False
            LinkButton3.Enabled = False
            LinkButton9.Enabled = False
        End If


        ' The expense block mirrors the caption group above: heading, More link and the three code
        ' lists.
        If Session("giExpenseReports") = False Or Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Then
            LinkExpense.Enabled = False
            LinkMoreExpense.Enabled = False
            Linkbutton39.Enabled = False
            Linkbutton40.Enabled = False
            Linkbutton41.Enabled = False

          
        End If

        ' Aging links get no captions in Page_Load but are still governed here by giAgingReports.
        If Session("giAgingReports") = False Or Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Then
            LinkAging.Enabled = False
            LinkMoreAging.Enabled = False
            Linkbutton28.Enabled = False
            Linkbutton29.Enabled = False
            Linkbutton30.Enabled = False
        End If

        ' Linkbutton18 is disabled with the employee group even though Page_Load gives it no
        ' caption.
        If Session("giEmployeeReports") = False Or Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Then
            LinkEmployee.Enabled = False
            LinkMoreEmployee.Enabled = False

            Linkbutton12.Enabled = False
            Linkbutton13.Enabled = False
            Linkbutton14.Enabled = False
            Linkbutton16.Enabled = False
            Linkbutton17.Enabled = False
            Linkbutton18.Enabled = False


        End If
        ' Billing permissions cover the manager billing analysis, write-up/write-down and default
        ' bill rate links, whose captions use the project and employee terms.
        If Session("giBillingReports") = False Or Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Then
           
            LinkBilling.Enabled = False
            LinkMoreBilling.Enabled = False

            Linkbutton20.Enabled = False
            Linkbutton21.Enabled = False
            Linkbutton23.Enabled = False
        End If


        ' The activity block covers the two code master files and the by-project detail link.
        If Session("giActivityReports") = False Or Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Then

            LinkActivity.Enabled = False
            LinkMoreActivity.Enabled = False

            Linkbutton33.Enabled = False
            Linkbutton34.Enabled = False
            Linkbutton35.Enabled = False

        End If
        '--------------------------------------

        If Session("giProjectReports") = False Or Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Then
            ' Inside the project block (giProjectReports), all eight project report links are
            ' disabled along with the heading and More link.
            LinkProject.Enabled = False
            LinkMoreProject.Enabled = False
          
            Linkbutton45.Enabled = False
            Linkbutton46.Enabled = False

            Linkbutton49.Enabled = False
            Linkbutton50.Enabled = False

            Linkbutton43.Enabled = False
            Linkbutton42.Enabled = False

            Linkbutton52.Enabled = False
            Linkbutton53.Enabled = False


        End If
        '------------------------------------------
        If Session("giPaymentReports") = False Or Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Then
            ' Inside the payment block (giPaymentReports), only the cash receipts journal and
            ' monthly graph links are affected besides the heading and More link.
            LinkPayment.Enabled = False
            LinkMorePayment.Enabled = False
          
            Linkbutton57.Enabled = False
            Linkbutton58.Enabled = False


        End If

        ' The client block covers the heading, More link and both client master file links.
        If Session("giClientReports") = False Or Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Then
            LinkClient.Enabled = False
            LinkMoreClient.Enabled = False
           
            Linkbutton25.Enabled = False
            Linkbutton26.Enabled = False

        End If

    End Sub
    ''' <summary>
    ''' Single-report handlers pass a fixed English report name, not the caption text, with both
    ''' trailing flags False; the name is what gp_OpenReport receives, whatever custom term the
    ''' caption shows.
    ''' </summary>
    Private Sub LinkButton9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton9.Click
        gp_OpenReport("Staff Performance by Project", Session, Me.Page, False, False)
    End Sub

    ''' <summary>
    ''' Opens the billable expense code list; Linkbutton40 and Linkbutton41 below open the
    ''' nonbillable list and the plain code list.
    ''' </summary>
    Private Sub Linkbutton39_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton39.Click
        gp_OpenReport("Expense Code Master File(Billable)", Session, Me.Page, False, False)
    End Sub

    Private Sub LinkProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkProject.Click
        gp_OpenReportSelection("project_ReportItems", Session, Me.Page)
    End Sub


    ''' <summary>
    ''' Each category handler passes only its key, the session and the page; the list of reports
    ''' shown is left to gp_OpenReportSelection.
    ''' </summary>
    Private Sub LinkExpense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkExpense.Click
        gp_OpenReportSelection("expense_ReportItems", Session, Me.Page)
    End Sub

    Private Sub LinkAging_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkAging.Click
        gp_OpenReportSelection("Aging_ReportItems", Session, Me.Page)
    End Sub

    Private Sub LinkBilling_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkBilling.Click
        gp_OpenReportSelection("billing_ReportItems", Session, Me.Page)
    End Sub

    Private Sub LinkActivity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkActivity.Click
        gp_OpenReportSelection("Activity_ReportItems", Session, Me.Page)
    End Sub

    Private Sub LinkPayment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkPayment.Click
        gp_OpenReportSelection("payment_ReportItems", Session, Me.Page)
    End Sub

    Private Sub LinkClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkClient.Click
        gp_OpenReportSelection("client_ReportItems", Session, Me.Page)
    End Sub

    Private Sub LinkMoreCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkMoreCompany.Click
        gp_OpenReportSelection("company_ReportItems", Session, Me.Page)
    End Sub

    Private Sub LinkMoreExpense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkMoreExpense.Click
        gp_OpenReportSelection("expense_ReportItems", Session, Me.Page)
    End Sub

    Private Sub LinkMoreAging_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkMoreAging.Click
        gp_OpenReportSelection("Aging_ReportItems", Session, Me.Page)
    End Sub

    Private Sub LinkMoreEmployee_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkMoreEmployee.Click
        gp_OpenReportSelection("employee_ReportItems", Session, Me.Page)
    End Sub

    Private Sub LinkMoreBilling_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkMoreBilling.Click
        gp_OpenReportSelection("billing_ReportItems", Session, Me.Page)
    End Sub

    Private Sub LinkMoreActivity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkMoreActivity.Click
        gp_OpenReportSelection("Activity_ReportItems", Session, Me.Page)
    End Sub

    Private Sub LinkMoreProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkMoreProject.Click
        gp_OpenReportSelection("project_ReportItems", Session, Me.Page)
    End Sub

    Private Sub LinkMorePayment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkMorePayment.Click
        gp_OpenReportSelection("payment_ReportItems", Session, Me.Page)
    End Sub

    Private Sub LinkMoreClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkMoreClient.Click
        gp_OpenReportSelection("client_ReportItems", Session, Me.Page)
    End Sub


    ''' <summary>
    ''' LinkButton5 gets no caption in Page_Load but is disabled with the company group.
    ''' </summary>
    Private Sub LinkButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton5.Click
        gp_OpenReport("Service Fee Schedule", Session, Me.Page, False, False)
    End Sub
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        gp_OpenReport("Expense Fee Schedule", Session, Me.Page, False, False)
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        gp_OpenReport("Staff Performance", Session, Me.Page, False, False)
    End Sub

    Private Sub LinkButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton4.Click
        gp_OpenReport("Payroll Report", Session, Me.Page, False, False)
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        gp_OpenReport("Work In Hand Report", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton40.Click
        gp_OpenReport("Expense Code Master File(NonBillable)", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton41.Click
        gp_OpenReport("Expense Codes", Session, Me.Page, False, False)
    End Sub

    ''' <summary>
    ''' The three aging handlers open the credit balance, 120-day and standard aging reports by
    ''' fixed name.
    ''' </summary>
    Private Sub Linkbutton28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton28.Click
        gp_OpenReport("Aging Credit Balance", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton29.Click
        gp_OpenReport("Aging Report(120 Days)", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton30.Click
        gp_OpenReport("Aging Report", Session, Me.Page, False, False)
    End Sub

    ''' <summary>
    ''' Time card handlers use the fixed "Employee" wording even when the caption shows a custom
    ''' employee term.
    ''' </summary>
    Private Sub Linkbutton12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton12.Click
        gp_OpenReport("Employee Time Card Summary", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton13.Click
        gp_OpenReport("Employee Time Card Summary(Weekly)", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton14.Click
        gp_OpenReport("Employee Time Card Summary(Bi-Weekly)", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton16.Click
        gp_OpenReport("Employee Time Card Summary(Monthly)", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton17.Click
        gp_OpenReport("Employee Expense Report", Session, Me.Page, False, False)
    End Sub

    ''' <summary>
    ''' Linkbutton18 opens a comparison report; its enabled state comes only from the employee
    ''' security block.
    ''' </summary>
    Private Sub Linkbutton18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton18.Click
        gp_OpenReport("A-Hours B-Hours Comparison", Session, Me.Page, False, False)
    End Sub

    ''' <summary>
    ''' The report name always says Project, whatever gs_Project_CusLabels_0 puts in front of
    ''' "Manager Billing Analysis" in the caption.
    ''' </summary>
    Private Sub Linkbutton20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton20.Click
        gp_OpenReport("Project Manager Billing Analysis", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton23.Click
        gp_OpenReport("Employee Default Bill Rates", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton21.Click
        gp_OpenReport("Write-Up,Write-Down Report by Project(Summary)", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton34.Click
        gp_OpenReport("Activity Codes Master File(NonBillable)", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton33.Click
        gp_OpenReport("Activity Codes Master File(Billable)", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton35.Click
        gp_OpenReport("Activity By Project(Detail)", Session, Me.Page, False, False)
    End Sub

    ''' <summary>
    ''' Each project handler maps one link to one fixed report name; the link's caption and security
    ''' block are set elsewhere in this class.
    ''' </summary>
    Private Sub Linkbutton45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton45.Click
        gp_OpenReport("Project Billing Schedule", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton46_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton46.Click
        gp_OpenReport("Project Budget Comparison", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton49_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton49.Click
        gp_OpenReport("Project Management Report", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton50_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton50.Click
        gp_OpenReport("Project Master File (List)", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton43_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton43.Click
        gp_OpenReport("Project Summary by Activity", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton42_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton42.Click
        gp_OpenReport("Project Time and Expenses", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton52_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton52.Click
        gp_OpenReport("Project Time Records", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton53_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton53.Click
        gp_OpenReport("Project Expense Records", Session, Me.Page, False, False)
    End Sub

    ''' <summary>
    ''' Payment handlers open the cash receipts journal and its monthly graph; both are disabled by
    ''' the payment security block.
    ''' </summary>
    Private Sub Linkbutton57_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton57.Click
        gp_OpenReport("Cash Receipts Journal", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton58_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton58.Click
        gp_OpenReport("Graph-Monthly Cash Receipts", Session, Me.Page, False, False)
    End Sub

    Private Sub Linkbutton25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton25.Click
        gp_OpenReport("Client Master File(List)", Session, Me.Page, False, False)
    End Sub

    ''' <summary>
    ''' The last handler opens the detailed client master file, paired with the list version above.
    ''' </summary>
    Private Sub Linkbutton26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton26.Click
        gp_OpenReport("Client Master File(Details)", Session, Me.Page, False, False)
    End Sub
End Class
