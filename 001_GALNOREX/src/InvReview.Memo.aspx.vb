' Both handlers answer a memo request by checking gridIR's selection and queuing client script: an
' alert when no row is selected, otherwise a call to ShowMemo, which runs in the browser after the
' postback.
Imports CrystalDecisions.Web
Imports CrystalDecisions.CrystalReports.Engine
Imports System
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Resources
Imports Microsoft.VisualBasic
Imports System.data.OleDb
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility
Imports System.Environment
Imports System.Web.Mail
Imports System.Configuration.ConfigurationSettings

Partial Class InvReview
    Inherits System.Web.UI.Page

    Protected Sub cmdMemo_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdMemo.Click
        ' SelectedIndex is -1 when no row is selected.
        If gridIR.SelectedIndex < 0 Then
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('No invoice selected'); </script>")
        Else
            ' Both branches register under the same type and key, so only one script block is
            ' emitted per postback.
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript>ShowMemo(); </script>")
        End If
    End Sub

    ''' <summary>
    ''' Mirrors cmdMemo_Click for the link control, so keep both handlers in step.
    ''' </summary>
    Protected Sub lnkMemo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkMemo.Click
        If gridIR.SelectedIndex < 0 Then
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('No invoice selected'); </script>")
        Else
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript>ShowMemo(); </script>")
        End If
    End Sub

End Class
