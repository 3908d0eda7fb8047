' Declares the server controls and instance fields of an ASP.NET Web Forms page class, and marks
' the class with IRequiresSessionState so that the request handler gets read and write access to
' session state. Each control field is Protected and WithEvents. That lets the page class ASP.NET
' builds from markup, which derives from this one, assign the control instances it creates. Any
' Sub whose Handles clause names one of these fields is attached to that control's events when the
' field is set. The four Dim fields at the end start at their type defaults on every request,
' because ASP.NET creates a new page object for each request.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Imports System.Web.Security
Imports CrystalDecisions.Web
Imports CrystalDecisions
Imports System
Imports System.Data
Imports System.Math
Imports System.Data.OleDb

Partial Public Class Project
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents gridProject As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnGeneral As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents btnBilling As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents btnAccount As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents btnOptions As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lnkProjHistory As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents pnlTab As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents HiddenField1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents PanelTextBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTemp As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Close, cancel, help, print, delete, new, save, update, clone and group each have both a
    ''' LinkButton and an ImageButton. ImageButton.Click passes ImageClickEventArgs, which derives
    ''' from EventArgs, so a single Sub taking EventArgs can list both controls in its Handles
    ''' clause.
    ''' </summary>
    Protected WithEvents lnkClose As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkCancel As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkHelp As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPrint As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkDelete As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdClose As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdCancel As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdPrint As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdDelete As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkNew As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdNew As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkSave As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSave As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdUpdate As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkUpdate As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdHelp As Global.System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' cmdFind is a plain Button beside txtFind. Posted text box values are loaded before postback
    ''' events are raised, so txtFind.Text already holds the submitted value when this Click runs.
    ''' </summary>
    Protected WithEvents cmdFind As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtFind As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lnkClone As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdClone As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkGroup As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdGroup As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' ddRows raises SelectedIndexChanged and chkFilters raises CheckedChanged only when the form
    ''' is next posted by some other control, unless AutoPostBack is set on them.
    ''' </summary>
    Protected WithEvents ddRows As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents chkFilters As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents pnlBottom As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The percent-complete and settlement-amount inputs are TextBox controls, so their Text is a
    ''' string that has to be parsed before any arithmetic or comparison.
    ''' </summary>
    Protected WithEvents txtProjPercentComplete As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblProjSettelement As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtProjectSettelementAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtMangr As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtClientAjax As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents listlinkMgr As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnklistClient As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents txtStreet2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblStreet2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProject As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjCode As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtCode As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblProjPhase As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtPhase As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjState As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjZip As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjOther1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjOther2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjOther3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjOther4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmbContractType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjDueDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtOther5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtOther6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtOther7 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label89 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents chkCtrlHrs As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkCtrlUnits As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtProjPhase As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lstProject As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Panel4 As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' The buttons and inputs above post back only when they are rendered inside this server-side
    ''' form, and ASP.NET allows just one such form to be visible on a page.
    ''' </summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Starts at 0 on each request and keeps only what the current request assigns to it.
    ''' </summary>
    Dim fs_MaxRecords As Integer
    ''' <summary>
    ''' Starts as False on each request, because a new page object is created for every request.
    ''' </summary>
    Dim AutoProjectID As Boolean
    ''' <summary>
    ''' Starts as Nothing on each request, so calling instance members of String on it before
    ''' assignment throws a NullReferenceException. A value set during one request is gone by the
    ''' next postback.
    ''' </summary>
    Dim gs_LastProjectID As String

    ''' <summary>
    ''' Starts as Nothing on each request. Once created, its Fill and Update calls run through its
    ''' Select, Insert, Update and Delete commands, and Update throws an InvalidOperationException
    ''' when a changed row needs a command that was never set.
    ''' </summary>
    Dim dAdapterDest As OleDbDataAdapter

End Class
