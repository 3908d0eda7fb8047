' Declares the code-behind class for an ASP.NET page, holding event-bound control fields,
' per-instance DataTables and numeric flags, with a constructor that adds no work.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Security.Cryptography

Partial Public Class TimeEntryPage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' WithEvents lets Handles clauses attach event handlers to these controls, and Protected lets
    ''' the page framework assign the markup controls whose IDs match.
    ''' </summary>
    Protected WithEvents cmdDummy As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lblOther1 As System.Web.UI.WebControls.Label
    Protected WithEvents lnkNextDay2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPreviousDay2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkToday2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkActivityFilters As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lstActivity As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblTEDate As System.Web.UI.WebControls.Label
    Protected WithEvents lblEmpProj2 As System.Web.UI.WebControls.Label
    Protected WithEvents lblTEDescription As System.Web.UI.WebControls.Label
    Protected WithEvents lblaHours As System.Web.UI.WebControls.Label
    Protected WithEvents lblTEHours As System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' A new page object is built for each request, so these tables start empty every time and keep
    ''' nothing between postbacks by themselves.
    ''' </summary>
    Dim _timeEntryTable As New System.Data.DataTable
    Dim _isOvertime As Short = 0
    Dim fi_isComp As Short = 0

    Dim _employeeTable As New System.Data.DataTable
    Dim dt_Proj As New System.Data.DataTable
    Dim dt_Activity As New System.Data.DataTable
    Dim dt_Vendor As New System.Data.DataTable
    Dim _employeeVendorTable As New System.Data.DataTable
    Private IGNORE_OTRatesFor_COMP_VAC_SICK_HOL As Boolean = False

    ''' <summary>
    ''' The field initializers above still run before this empty body.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
