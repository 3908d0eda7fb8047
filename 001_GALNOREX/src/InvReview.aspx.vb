' Declares the code-behind part of an ASP.NET page class. The class holds an invoice DataTable,
' two integer counters, a string field and a data helper object, alongside a large set of server
' controls. The controls are Protected WithEvents fields, so the page framework fills them from
' the markup by matching IDs, and Handles clauses can bind their events. Implementing
' IRequiresSessionState marks the page as needing read-write session state, so Session is loaded
' before the page code runs. A new page instance is built on every request, so none of these
' fields keep their values between postbacks on their own.
Imports System.Web.UI
Imports System.Web.SessionState
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Crystal = CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared

Partial Public Class InvReview
    Inherits Page
    Implements IRequiresSessionState


#Region "Global Variables Declaration"
    ''' <summary>
    ''' Dim at class level makes a field Private. fi_Rows and fi_LastRow start at zero on each
    ''' request, so code must set them before using them as counts or indexes.
    ''' </summary>
    Dim fi_Rows As Integer
    ''' <summary>
    ''' Starts as Nothing on each request, so code must fill it or test it for Nothing before
    ''' reading rows. DataTable has no Imports in this file, so its name resolves through the
    ''' project's imported namespaces.
    ''' </summary>
    Dim _invoiceTable As DataTable
    Dim fi_LastRow As Integer
    ''' <summary>
    ''' Private here gives the same access as the Dim fields around it. The value starts as Nothing,
    ''' not an empty string.
    ''' </summary>
    Private fs_ProjectMIFile As String
    ''' <summary>
    ''' Only declared, never created here, so it holds Nothing until code assigns an instance. A
    ''' call through it before that raises NullReferenceException.
    ''' </summary>
    Dim obj_GetDataTable As AJAXEngine.GetDataTables
#End Region

    ''' <summary>
    ''' ASP.NET needs a public parameterless constructor to create the page. This one does nothing,
    ''' so all field setup has to happen in page events.
    ''' </summary>
    Public Sub New()
    End Sub

#Region "Web Form Designer Generated Code"

    ''' <summary>
    ''' Each control field must keep the same name as its control's ID in the markup, or the
    ''' framework leaves it as Nothing. WithEvents is what lets handlers declared with Handles
    ''' attach to these controls.
    ''' </summary>
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents cmdMemo As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkMemo As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdUpdateInvNo As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkUpdateInvNo As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ddRows As System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmdMarkPrinted As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkClose As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdClose As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkPrint As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdPrint As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkHelp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkMarkPrinted As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdReverse As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkReverse As System.Web.UI.WebControls.LinkButton
    Protected WithEvents chkFilters As System.Web.UI.WebControls.CheckBox
    Protected WithEvents lnkShowHideCols As System.Web.UI.WebControls.LinkButton
    Protected WithEvents chkmst As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkmet As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chktax As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkamount As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkduedate As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkoverdue As System.Web.UI.WebControls.CheckBox
    Protected WithEvents lnkok As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkcan As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkClearall As System.Web.UI.WebControls.LinkButton
    Protected WithEvents pnlShowTaxes As System.Web.UI.WebControls.Panel
    Protected WithEvents cmdRefresh As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkRefresh As System.Web.UI.WebControls.LinkButton
    Protected WithEvents pnlTB As System.Web.UI.WebControls.Panel
    Protected WithEvents lblCompany As System.Web.UI.WebControls.Label
    Protected WithEvents chkDraftInv As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkUnprinted As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkPrinted As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkISC As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkISO As System.Web.UI.WebControls.CheckBox
    Protected WithEvents lnkCalLateFee As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These three lists each hold one part of a date. Reading the date means combining all three,
    ''' and the result should be checked as a real calendar date, because the day list alone cannot
    ''' rule out days past a month's end.
    ''' </summary>
    Protected WithEvents ddLFDay As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddLFMonth As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddLFYear As System.Web.UI.WebControls.DropDownList
    Protected WithEvents chkLateFee As System.Web.UI.WebControls.CheckBox
    Protected WithEvents lnkLFToday As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkLFPrevDay As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkLFNextDay As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Panel3 As System.Web.UI.WebControls.Panel
    Protected WithEvents lnkPMFilters As System.Web.UI.WebControls.LinkButton
    Protected WithEvents chkPM As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents txtPM As System.Web.UI.WebControls.TextBox
    Protected WithEvents lbPM As System.Web.UI.WebControls.ListBox
    Protected WithEvents chkPG As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents txtPG As System.Web.UI.WebControls.TextBox
    Protected WithEvents lbPG As System.Web.UI.WebControls.ListBox
    Protected WithEvents chkCG As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents txtCG As System.Web.UI.WebControls.TextBox
    Protected WithEvents lbCG As System.Web.UI.WebControls.ListBox
    Protected WithEvents lstemp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkProjFilter As System.Web.UI.WebControls.LinkButton
    Protected WithEvents chkProj As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtProj As System.Web.UI.WebControls.TextBox
    Protected WithEvents lstMatch As System.Web.UI.WebControls.ListBox
    Protected WithEvents lstproj As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkClientFilters As System.Web.UI.WebControls.LinkButton
    Protected WithEvents chkClient As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtClient As System.Web.UI.WebControls.TextBox
    Protected WithEvents lbClient As System.Web.UI.WebControls.ListBox
    Protected WithEvents lstclient As System.Web.UI.WebControls.LinkButton
    Protected WithEvents chkDated As System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' The To date is split across three lists in the same way as the From date below, so both need
    ''' combining and checking before they are compared.
    ''' </summary>
    Protected WithEvents ddToDay As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddToMonth As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents ddToYear As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lnkFromPrevDay As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkToToday As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkFromNextDay As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' The From day, month and year lists are read together. The next-day and previous-day links
    ''' beside them change one date, which may roll across a month or year boundary.
    ''' </summary>
    Protected WithEvents ddFromDay As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddFromMonth As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents ddFromYear As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lnkToPrevDay As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkFromToday As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkToNextDay As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblViewBy As System.Web.UI.WebControls.Label
    Protected WithEvents chkInv As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtInvNo As System.Web.UI.WebControls.TextBox
    Protected WithEvents lbInvNo As System.Web.UI.WebControls.ListBox
    Protected WithEvents pnlMain As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' gridIR is the page's only DataGrid field. The page keeps no row data in fields across
    ''' requests, so paging or sorting on the grid needs its data bound again.
    ''' </summary>
    Protected WithEvents gridIR As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Form1 is the server-side form, and postbacks from all the link and image buttons above are
    ''' submitted through it.
    ''' </summary>
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' Each name here carries its own parentheses, so all six are String arrays, not single
    ''' strings. The first three start empty; the others stay Nothing until assigned, so check
    ''' them before reading their Length or looping over them.
    ''' </summary>
    Dim getProjectIds(-1), getEmplyeeIds(-1), getClientIds(-1), getInvNums(), getPGIds(), getCGIds() As String

End Class
