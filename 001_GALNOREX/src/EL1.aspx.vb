' Declares the server controls of one ASP.NET Web Forms page as typed, event-capable fields and
' hooks the page's Init event. The page framework assigns each field when the markup holds a
' server control with the same ID and a compatible type, so the names must match the markup
' exactly. Option Strict On rejects implicit narrowing conversions and late binding, and Option
' Explicit On requires every variable to be declared.
Option Strict On
Option Explicit On

Partial Public Class ExpenseLogPage2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each Global.-qualified type resolves from the root namespace, so a local namespace named
    ''' System cannot shadow it. WithEvents lets a method of this class handle the control's events
    ''' through a Handles clause. A field with no matching control ID stays Nothing.
    ''' </summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents pnlMain As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lblCompany As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCover As Global.System.Web.UI.WebControls.Image
    ''' <summary>
    ''' A LinkButton renders as a hyperlink that posts the form back through client script, so it
    ''' needs script enabled in the browser to raise Click.
    ''' </summary>
    Protected WithEvents lnkPrintEL As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Unless AutoPostBack is set in markup, CheckedChanged is raised only on the next postback
    ''' that some other control starts.
    ''' </summary>
    Protected WithEvents chkSubmitted As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents lnkSubmit As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' An ImageButton's Click passes an ImageClickEventArgs with the X and Y pixel position of the
    ''' click inside the image.
    ''' </summary>
    Protected WithEvents cmdSubmit As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkLastTen As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkClose As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkCancelAll As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkHelp As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPrint As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkDelete As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdClose As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdCancelAll As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdPrint As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdDelete As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkFind As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNew As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdNew As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkSave As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSave As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdUpdate As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkUpdate As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents chkFilters As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents pnlTB As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents txtELID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents gridEL As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents lnkPreviousDay As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNextDay As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkToday As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LnkEmpProjFilters As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblRows As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddRows As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblViewBy As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblEmpProj As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPeriod As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPeriodIncl As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdRefresh As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmbViewBy As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtEmpProj As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmbPeriod As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddMonth As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddDay As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddYear As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lnkRefresh As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents EmployeeSelectLink As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents pnlSelection As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents txtMsg As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Radio buttons exclude each other only when they share the same GroupName, which the markup
    ''' sets.
    ''' </summary>
    Protected WithEvents rViewBy As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents rViewBy2 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents Calendar1 As Global.System.Web.UI.WebControls.Calendar
    Protected WithEvents lnkTE As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents pnlCalendar As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Controls that post back, such as the LinkButton and ImageButton fields, must render inside
    ''' this server-side form.
    ''' </summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs during the page's Init stage, before view state and posted form values are loaded.
    ''' InitializeComponent has an empty body, so this call has no effect at run time.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
