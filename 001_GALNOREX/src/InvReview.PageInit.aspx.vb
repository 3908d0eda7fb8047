' Supplies page-level setup for an invoice list page: typed accessors for the request's profile
' and application object, the designer's Init hook, relabeling from session values, and a
' draft-mode switch. The relabel routine reads custom label text from session, applies it to form
' labels and grid headers, then clears the grid selection and rebinds. The draft toggle clears and
' locks the print and status filters so that the mark-printed controls can act as draft
' processing.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing.Color

Partial Public Class InvReview
    Inherits System.Web.UI.Page

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            ' CType throws InvalidCastException if the context's profile is not a DefaultProfile.
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub fp_ImplementCustomLabels()
        ' A missing session key yields Nothing, and ToString then throws, so these keys must be
        ' set before this runs.
        Label1.Text = Session.Item("gs_Project_CusLabels_0").ToString & ":"
        Label2.Text = Session.Item("Client_CustomLabel").ToString & ":"
        Label5.Text = Session.Item("Client_CustomLabel").ToString & " Group:"
        Label4.Text = Session.Item("gs_Project_CusLabels_0").ToString & " Group:"
        Label3.Text = Session.Item("gs_Project_CusLabels_0").ToString & " Mgr:"
        ' Columns 4 and 5 are taken by position, so reordering the grid's columns would put these
        ' headers on the wrong columns.
        gridIR.Columns(4).HeaderText = Session.Item("gs_Project_CusLabels_0").ToString & " ID"
        gridIR.Columns(5).HeaderText = Session.Item("gs_Project_CusLabels_0").ToString & " Name"
        ' The selection is reset before rebinding so that no row stays selected under the new
        ' headers.
        gridIR.SelectedIndex = -1
        gridIR.DataBind()
    End Sub
    Private Sub fp_ToggleDraftInv()
        'Checked = Process Draft Mode
        If chkDraftInv.Checked = True Then
            chkPrinted.Checked = False
            chkPrinted.Enabled = False
            chkUnprinted.Checked = False
            chkUnprinted.Enabled = False
            chkISC.Checked = False
            chkISC.Enabled = False
            chkISO.Checked = False
            chkISO.Enabled = False
            cmdMarkPrinted.ToolTip = "Click to Process Selected Draft Invoice(s)"
            lnkMarkPrinted.Text = "Process Inv"
            lnkMarkPrinted.ToolTip = "Click to Process Selected Draft Invoice(s)"
        End If
    End Sub
End Class
