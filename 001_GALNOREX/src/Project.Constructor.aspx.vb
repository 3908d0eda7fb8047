' Declares a web page class that marks itself as needing read and write session state and holds
' two DataTable fields, each created empty whenever an instance is built.
Imports System.Data.SqlClient
Imports System.IO.MemoryStream
Imports System.Web.HttpContext
Imports System.Web
Imports Microsoft.VisualBasic
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.SessionState
Imports System.Web.UI.Page
Imports System.Drawing
Imports System.Drawing.SystemColors
Imports GALNOREX.MySession
Imports System.Data
Imports System.Data.OleDb

Partial Public Class Project
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' ASP.NET creates a new page instance for each request, so rows put here are lost between
    ''' requests unless saved elsewhere.
    ''' </summary>
    Dim ProjectTable As DataTable = New DataTable

#Region "Local Variables"

    Dim f_dtProject As DataTable = New DataTable

#End Region

    ''' <summary>
    ''' The field initializers above still run before this empty body, because Visual Basic places
    ''' them in every constructor.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
