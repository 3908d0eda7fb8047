Imports System.Web.Profile
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Jayrock.Json.Conversion
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Web

Partial Public Class Report_View
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lnkExport As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmbExportType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmdClose As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkPrint As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdPrint As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkHelp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkClose As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkfirst As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnknext As System.Web.UI.WebControls.LinkButton
    Protected WithEvents PreviousPageLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LastPageLink2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Panel3 As System.Web.UI.WebControls.Panel
    Protected WithEvents Image1 As System.Web.UI.WebControls.Image
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents CrystalReportViewer1 As CrystalDecisions.Web.CrystalReportViewer
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    Public Sub New()
        MyBase.New()
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++
    'overide the properties to accomodate the profiles.
    '++++++++++++++++++++++++++++++++++++++++++++++++++
    Protected Overloads ReadOnly Property [Profile]() As DefaultProfile
        Get
            ' Converts the request's untyped Context.Profile to DefaultProfile, so callers get
            ' typed profile properties; assigning to the property name sets the value Get returns.
            Profile = CType(Context.Profile, DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Shadows the base ApplicationInstance by name and returns the running application object
    ''' typed as ASP.global_asax, so its members can be used without a cast at each call site.
    ''' </summary>
    Protected Overloads ReadOnly Property [ApplicationInstance]() As ASP.global_asax
        Get
            ApplicationInstance = CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    '+++++++++++++++++++++++++++++++++++++++++++++++++
    'this kills the designer but it will run
    '+++++++++++++++++++++++++++++++++++++++++++++++++
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Declared only to satisfy the designer region; nothing in this class reads or writes it.
    ''' </summary>
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs during page Init, before Page_Load; the InitializeComponent it calls has an empty body.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Accumulates the Crystal record selection formula across calls to the filter functions within
    ''' one request; a new page instance is created per request, so it starts empty each time.
    ''' </summary>
    Dim Selection_Formula As String = String.Empty
    Private Record_Selection As String = String.Empty
    Private s_RName As String = String.Empty
    Private date1a As String = String.Empty
    Private date1b As String = String.Empty
    Private date2a As String = String.Empty
    Private date2b As String = String.Empty
    Private hash As String = String.Empty

    ''' <summary>
    ''' A new ReportDocument is created for each page instance, so it does not by itself carry a
    ''' loaded report across postbacks.
    ''' </summary>
    Private crReportDocument As New ReportDocument
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        ' when called from the navigator, clear the filters
        If Session("ReportFromNavigator") = True Then
            ' if filters were never picked, set to null...
            Session("DateFilter1a") = Nothing : Session("DateFilter1b") = Nothing : Session("DateFilter2a") = Nothing
            ' All ten date and other filter session keys are cleared together, so when a report is
            ' opened from the navigator, no bound left over from an earlier run feeds the filter
            ' functions.
            Session("DateFilter2b") = Nothing : Session("OtherFilter1a") = Nothing : Session("OtherFilter1b") = Nothing
            Session("OtherFilter2a") = Nothing : Session("OtherFilter2b") = Nothing
            Session("OtherFilter3a") = Nothing : Session("OtherFilter3b") = Nothing
        End If

        If Not Me.Page.IsPostBack Then

            ' These resets happen only on the first request, so paging state and CalledFrom
            ' persist across the viewer's postbacks.
            LastPageNumber = 0
            Session("CalledFrom") = ""

            ' Only the IR and BR report codes get validation and a report file here; any other
            ' Report_Name skips straight to viewer setup.
            If Session("Report_Name") = ("IR") Then
                Session("CalledFrom") = "Billing\InvReview.aspx"

                ' Concatenating an empty string turns a missing session value (Nothing) into a
                ' string, so Trim can run without a null check.
                If (Session("IR_ContractType") & "").Trim = "" Then
                    Label1.Text = "Please select an Invoice before printing"
                    Me.CrystalReportViewer1.Visible = False
                    Exit Sub
                End If

                'If user is not allowed to view all Invoices other than current the close this window, Print Report button can have this issue!
                If Session("AllowtoPrintPrevInvs_IR") = False Then
                    ' Disabled before redirecting so the browser does not try to restore a scroll
                    ' position on default.aspx.
                    Me.MaintainScrollPositionOnPostBack = False
                    Response.Redirect("default.aspx")
                    Response.End()
                End If

                'Set the correct report file
                If Not ff_SetReportFile() Then
                    Exit Sub
                End If
            ElseIf Session("Report_Name") = ("BR") Then
                Session("CalledFrom") = "Billing\BReview.aspx"

                ' Same blank check as the invoice branch, keyed on the bill's project ID instead
                ' of the contract type.
                If (Session("BR_TEDProjectID") & "").Trim = "" Then
                    Label1.Text = "Please select a Bill before printing"
                    Me.CrystalReportViewer1.Visible = False
                    Exit Sub
                End If

                'If user is not allowed to view Bill Review then show error message and quit
                If Session("AllowPrint_BR") = False Then
                    Me.MaintainScrollPositionOnPostBack = False
                    Response.Redirect("default.aspx")
                    Response.End()
                End If

                'Set the correct report file
                If Not ff_SetReportFile() Then
                    Exit Sub
                End If
            End If

            'Help call uses the "DisplayHelp" method in the global.js javascript file
            Me.lnkPrint.Attributes.Add("href", "javascript:PrintReport()")
            ' Print, help and close are wired as client-side JavaScript, so clicking them does not
            ' post back to this page.
            Me.cmdPrint.Attributes.Add("onclick", "javascript:PrintReport()")
            Me.lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('" & "/billing_and_reports/report_selection.htm" & "','false')")
            Me.lnkClose.Attributes.Add("href", "javascript:window.close();")
            Me.cmdClose.Attributes.Add("onclick", "javascript:window.close();")

            Dim v_Boolean As Boolean

            ' Paging setup below depends on this result; when it is False, page count and link
            ' states are left untouched.
            v_Boolean = InitCrystalViewer()

            Dim Path As String = String.Empty

            ' Builds a per-session export folder path under the application root, keyed by
            ' SessionID, so exports from concurrent sessions go to separate folders; it is kept in
            ' Session("Path") for later requests.
            Path = Request.PhysicalApplicationPath() + "ReportExports\" + Session.SessionID
            Session("Path") = Path

            If v_Boolean = True Then

                GetLastPageNumber()
                ControlEnablePageNavigationLinks()

            End If

        Else
            ' On a postback, a fresh page instance has no report attached, so the document saved
            ' in session is reattached; Page_Load runs before the click handlers, so the
            ' navigation links below act on this restored source.
            Me.CrystalReportViewer1.ReportSource = CType(Session("crReportDocument"), ReportDocument)

        End If


    End Sub

    Private Function FormulaText(ByVal value As Object) As String
        ' Doubles each single quote, so a value such as O'Brien becomes O''Brien and stays inside
        ' the single-quoted literal the filter functions build.
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Appends a range test on the given field when both OtherFilter1a and OtherFilter1b are set,
    ''' for example {Project.ID} in 'A' to 'B'; when either is missing, it returns an empty string
    ''' but leaves Selection_Formula as built so far.
    ''' </summary>
    Public Function filterProjectID(ByVal tblProject As String) As String
        If (Not Session("OtherFilter1a") = Nothing) And (Not Session("OtherFilter1b") = Nothing) Then
            If Selection_Formula = "" Then
                ' The field name is inserted between braces as passed, while the two bounds are
                ' quoted through FormulaText.
                Selection_Formula = "{" & tblProject & "} in " & "'" & FormulaText(Session("OtherFilter1a")) & "'" & " to " & "'" & FormulaText(Session("OtherFilter1b")) & "'"
                Return Selection_Formula
            Else
                ' Later clauses are joined with " and ", so every active filter must match;
                ' calling filterProjectID then filterClientID yields {P} in 'a' to 'b' and {C} in
                ' 'c' to 'd'.
                Selection_Formula = Selection_Formula & " and " & "{" & tblProject & "} in " & "'" & FormulaText(Session("OtherFilter1a")) & "'" & " to " & "'" & FormulaText(Session("OtherFilter1b")) & "'"
                Return Selection_Formula
            End If
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Same pattern as filterProjectID, gated on OtherFilter2a and OtherFilter2b and returning the
    ''' whole accumulated formula.
    ''' </summary>
    Public Function filterClientID(ByVal tblClient As String) As String
        If (Not Session("OtherFilter2a") = Nothing) And (Not Session("OtherFilter2b") = Nothing) Then
            If Selection_Formula = "" Then
                Selection_Formula = "{" & tblClient & "} in " & "'" & FormulaText(Session("OtherFilter2a")) & "'" & " to " & "'" & FormulaText(Session("OtherFilter2b")) & "'"
                Return Selection_Formula
            Else
                Selection_Formula = Selection_Formula & " and " & "{" & tblClient & "} in " & "'" & FormulaText(Session("OtherFilter2a")) & "'" & " to " & "'" & FormulaText(Session("OtherFilter2b")) & "'"
                Return Selection_Formula
            End If
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Same pattern, gated on OtherFilter3a and OtherFilter3b.
    ''' </summary>
    Public Function filterEmployeeID(ByVal tblEmployeeID As String) As String
        If (Not Session("OtherFilter3a") = Nothing) And (Not Session("OtherFilter3b") = Nothing) Then
            If Selection_Formula = "" Then
                Selection_Formula = "{" & tblEmployeeID & "} in " & "'" & FormulaText(Session("OtherFilter3a")) & "'" & " to " & "'" & FormulaText(Session("OtherFilter3b")) & "'"
                Return Selection_Formula
            Else
                Selection_Formula = Selection_Formula & " and " & "{" & tblEmployeeID & "} in " & "'" & FormulaText(Session("OtherFilter3a")) & "'" & " to " & "'" & FormulaText(Session("OtherFilter3b")) & "'"
                Return Selection_Formula
            End If
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' The session keys DateFilter1a and DateFilter1b only decide whether the clause is added; the
    ''' bounds written into the formula come from the date1a and date1b fields, each wrapped in the
    ''' hash field on both sides.
    ''' </summary>
    Public Function filterDate1(ByVal tblDate1 As String) As String
        If (Not Session("DateFilter1a") = Nothing) And (Not Session("DateFilter1b") = Nothing) Then
            If Selection_Formula = "" Then
                Selection_Formula = "{" & tblDate1 & "} in " & hash & date1a & hash & " to " & hash & date1b & hash
                Return Selection_Formula
            Else
                Selection_Formula = Selection_Formula & " and {" & tblDate1 & "} in " & hash & date1a & hash & " to " & hash & date1b & hash
                Return Selection_Formula
            End If
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Works like filterDate1 but is gated on DateFilter2a and DateFilter2b and uses date2a and
    ''' date2b as bounds.
    ''' </summary>
    Public Function filterDate2(ByVal tblDate2 As String) As String
        If (Not Session("DateFilter2a") = Nothing) And (Not Session("DateFilter2b") = Nothing) Then
            If Selection_Formula = "" Then
                Selection_Formula = "{" & tblDate2 & "} in " & hash & date2a & hash & " to " & hash & date2b & hash
                Return Selection_Formula
            Else
                Selection_Formula = Selection_Formula & " and {" & tblDate2 & "} in " & hash & date2a & hash & " to " & hash & date2b & hash
                Return Selection_Formula
            End If
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Hides the viewer together with the first, next, previous and last links, so no paging
    ''' control remains when there is no report to show.
    ''' </summary>
    Private Sub Hide_Controls()

        Me.CrystalReportViewer1.Visible = False

        'Hide first/next/prev/last page navigation links
        Me.lnkfirst.Visible = False
        Me.lnkfirst.Visible = False
        Me.lnknext.Visible = False
        Me.PreviousPageLink.Visible = False
        Me.LastPageLink2.Visible = False


    End Sub

    Private Sub message_SecurityOn()

        ' Writes raw HTML straight into the response output stream rather than through a page
        ' control, so it appears wherever the response is at when called.
        Response.Write(("<CENTER><br><br><br><br><br><br><br><br><br><FONT Face= 'Verdana' Color ='Red'>You are not Authorized to view this Report...</B></FONT><br><P><P><FONT Face= 'Verdana'  size='2'>Contact your administrator.<BR>Thank You!</FONT></CENTER>"))

    End Sub


    ''' <summary>
    ''' Each paging handler moves the viewer first and then recalculates which links are enabled, so
    ''' link states always reflect the page just shown.
    ''' </summary>
    Private Sub lnknext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnknext.Click
        Me.CrystalReportViewer1.ShowNextPage()
        ControlEnablePageNavigationLinks()
    End Sub

    Private Sub lnkfirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkfirst.Click
        Me.CrystalReportViewer1.ShowFirstPage()
        ControlEnablePageNavigationLinks()
    End Sub

    ''' <summary>
    ''' Bound to LastPageLink2 through the Handles clause despite the method name.
    ''' </summary>
    Private Sub lnklnklast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LastPageLink2.Click
        Me.CrystalReportViewer1.ShowLastPage()
        ControlEnablePageNavigationLinks()
    End Sub

    ''' <summary>
    ''' Relies on Page_Load having reattached the session report on this postback; otherwise the
    ''' viewer would have no source to page through.
    ''' </summary>
    Private Sub lnkprev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviousPageLink.Click
        Me.CrystalReportViewer1.ShowPreviousPage()
        ControlEnablePageNavigationLinks()
    End Sub


End Class 'end of report_view class
