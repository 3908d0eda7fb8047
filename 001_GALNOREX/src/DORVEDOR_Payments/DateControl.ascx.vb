Imports System.Web.UI.WebControls

Namespace DORVEDOR_Payments
''' <summary>The payment date box (DateControl.ascx): today's date until one is set or typed.</summary>
Public Class DateControl
    Inherits System.Web.UI.UserControl

    Protected WithEvents txtDate As TextBox

    Public Property PDate() As Date
        Get
            Return CDate(txtDate.Text)
        End Get
        Set(ByVal value As Date)
            txtDate.Text = value.ToShortDateString
        End Set
    End Property

    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If Not IsPostBack AndAlso txtDate.Text = String.Empty Then PDate = Today
    End Sub
End Class
End Namespace
