' Declares the server controls of an ASP.NET page and gives the page one initialisation step. The
' controls are drop-down lists, text boxes with matching labels, link buttons paired with image
' buttons, two panels, an image and the page's form. Each field is Protected WithEvents, so it can
' be bound to markup controls with the same ID, and a Handles clause in this partial class can
' attach to its events. On initialisation, Page_Init calls InitializeComponent, whose body is
' empty, so that call sets up nothing.
Option Explicit On

Imports System.Data.SqlClient
Imports System
Imports Jayrock.Json
Imports Jayrock.Json.Conversion
Partial Public Class Budget
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The three drop-down lists are declared WithEvents, so a handler can subscribe to events such
    ''' as SelectedIndexChanged through a Handles clause rather than wiring them in code.
    ''' </summary>
    Protected WithEvents ddEmpGroupId As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddXGID As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddAGID As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lnkEmpList As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkActList As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents lnkExpList As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label17 As System.Web.UI.WebControls.Label
    Protected WithEvents lblXGID As System.Web.UI.WebControls.Label
    Protected WithEvents lblAC As System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Most text boxes from here on have a label with the same suffix (txtTax3 and lblTax3, txtRate
    ''' and lblRate), so a change to one input usually needs a matching change to its label.
    ''' </summary>
    Protected WithEvents txtTax3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTax3 As System.Web.UI.WebControls.Label
    Protected WithEvents txtTax2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTax2 As System.Web.UI.WebControls.Label
    Protected WithEvents lblHrs As System.Web.UI.WebControls.Label
    Protected WithEvents txtUnit As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblCost As System.Web.UI.WebControls.Label
    Protected WithEvents txtRate As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblMU As System.Web.UI.WebControls.Label
    Protected WithEvents txtMU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblAGID As System.Web.UI.WebControls.Label
    Protected WithEvents lblEC As System.Web.UI.WebControls.Label
    Protected WithEvents txtDone As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTax1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCost As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtHrs As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label24 As System.Web.UI.WebControls.Label
    Protected WithEvents lblRate As System.Web.UI.WebControls.Label
    Protected WithEvents lblUnit As System.Web.UI.WebControls.Label
    Protected WithEvents lblTax1 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A Panel renders its child controls together, so hiding Panel7 hides everything declared
    ''' inside it in the markup.
    ''' </summary>
    Protected WithEvents Panel7 As System.Web.UI.WebControls.Panel
    Protected WithEvents lnkHelp As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Several actions have two controls, a LinkButton and an ImageButton, such as lnkUpdate and
    ''' cmdUpdate or lnkSave and cmdSave. A handler added for one action needs to cover both
    ''' controls for the action to behave the same from either.
    ''' </summary>
    Protected WithEvents lnkUpdate As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkCancel As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkAddNewAct As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkAddNewExp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents imgaddExp As System.Web.UI.WebControls.ImageButton
    Protected WithEvents imgaddAct As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkSave As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkPrint As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkDelete As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNew As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkClose As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkDeleteBudget As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkCreateEst As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdPrint As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdDelete As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdDeleteBudget As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdEstimate As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdUpdate As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdNew As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdClose As System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' pnlBottom groups controls in the same way as Panel7, so its Visible setting applies to all
    ''' of its children.
    ''' </summary>
    Protected WithEvents pnlBottom As System.Web.UI.WebControls.Panel
    Protected WithEvents imgBudget As System.Web.UI.WebControls.Image
    ''' <summary>
    ''' ASP.NET server controls that post back must sit inside a server-side form, and Form1 refers
    ''' to that form.
    ''' </summary>
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' This method has no Handles clause, so it runs only if the page's AutoEventWireup setting
    ''' binds it to the Init event by name.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
