' Declares the server controls, working data tables and flag fields of an ASP.NET page for logging
' expenses, as one part of a partial class whose declarations the compiler merges with any other
' partial declaration of ExpenseLogPage2. The class implements IRequiresSessionState, a marker
' interface that gives the page read-write access to session state during each request. The only
' behaviour shown is the constructor, which chains to the base Page constructor.
Imports System.Data.SqlClient

Partial Public Class ExpenseLogPage2
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


    ''' <summary>
    ''' Each field is Protected so that ASP.NET can assign the page control whose ID matches the
    ''' field name. WithEvents lets methods bind to that control's events through Handles clauses.
    ''' </summary>
    Protected WithEvents cmdDummy As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkPreviousDay2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNextDay2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkToday2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents chkPaid As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkReimb As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkSubmit As System.Web.UI.WebControls.CheckBox
    Protected WithEvents lnkExpenseFilters As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lstExpense As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ddYear2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddDay2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddMonth2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblTEDate As System.Web.UI.WebControls.Label
    Protected WithEvents lblEmpProj2 As System.Web.UI.WebControls.Label
    Protected WithEvents lblExpenseID As System.Web.UI.WebControls.Label
    Protected WithEvents lblELDescription As System.Web.UI.WebControls.Label
    Protected WithEvents txtELDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUnits As System.Web.UI.WebControls.Label
    Protected WithEvents lblCost As System.Web.UI.WebControls.Label
    Protected WithEvents lblmu As System.Web.UI.WebControls.Label
    Protected WithEvents lblchgAmt As System.Web.UI.WebControls.Label
    Protected WithEvents lblELTax1 As System.Web.UI.WebControls.Label
    Protected WithEvents lblELTax2 As System.Web.UI.WebControls.Label
    Protected WithEvents lblELTax3 As System.Web.UI.WebControls.Label
    Protected WithEvents lblProjectName As System.Web.UI.WebControls.Label
    Protected WithEvents txtUnits As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCost As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtMU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtchgAmt As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtELTax1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtELTax2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtELTax3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtProjectName As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkBillable As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkApproved As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkBillStatus As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtELMemo As System.Web.UI.WebControls.TextBox
    Protected WithEvents lnkEmpProj2Filters As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lstcmbEmp2 As System.Web.UI.WebControls.LinkButton


#Region " Web Form Designer Generated Code "

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region
    ''' <summary>
    ''' These tables are created empty with each page instance. ASP.NET builds a new page object for
    ''' every request, so their contents do not carry across postbacks unless they are rebuilt or
    ''' stored elsewhere.
    ''' </summary>
    Dim _dataTable As New DataTable
    ''' <summary>
    ''' Int16 flags start at 0, so neither condition counts as met until code sets them.
    ''' </summary>
    Dim _isOvertime As Int16 = 0		'this tells the system whether total OT hours exceeds the limit
    Dim fi_isComp As Int16 = 0  'This tells the system if the current hrs. would exceed the employe's available comp hours
    Dim _employeeTable As New DataTable
    Dim dt_Proj As New DataTable
    Dim dt_Expense As New DataTable
    Dim dt_vendor As New DataTable
    Dim _employeeVendorTable As New DataTable

    ''' <summary>
    ''' Only calls the Page base constructor, so all control and table fields are set up by their
    ''' own initialisers.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

End Class
