Imports System.Web.UI.WebControls
Imports GALNOREX.BQENUMS
Imports GALNOREX.BQWebSuite_ProjectControl

''' <summary>
''' The projects page's clone pop-up (../Project/ProjectClone.aspx): copies a project's control
''' rows onto the projects of a project group through ProjectControl_Clone.
''' </summary>
Public Class ProjectClone
    Inherits System.Web.UI.Page

    Protected WithEvents txtProject As TextBox
    Protected WithEvents ddProjectGroup As DropDownList
    Protected WithEvents btnClone As Button

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Unless Session("ID") matches the current session ID, the page writes an expired-session
        ' message, and Response.End stops everything below.
        If Session("ID") <> Session.SessionID Then
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        If Not Page.IsPostBack Then
            txtProject.Text = Session("ProjectID") & ""
            ' On first load only, the project box is prefilled from Session("ProjectID"). The
            ' group list gets one item per ProjectGroup row, shown as "PGID - PGName" with PGID as
            ' its value.
            Dim dt As DataTable = gf_GetDataTable(Session("cnGlobal"), "SELECT PGID, PGName FROM ProjectGroup ORDER BY PGID", 0, 10, Session("MaximumRecords"), True)
            For Each row As DataRow In dt.Rows
                ddProjectGroup.Items.Add(New ListItem(row("PGID") & " - " & row("PGName"), row("PGID") & ""))
            Next
        End If
    End Sub

    Private Sub btnClone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClone.Click
        ' Nothing is cloned unless both a project ID and a group are given.
        If txtProject.Text.Trim() = "" OrElse ddProjectGroup.SelectedValue = "" Then Exit Sub
        ' JET selects the Access database type and any other provider the SQL type; the connection
        ' is closed right after Clone.
        Dim objClone As New ProjectControl_Clone(Session("gs_ConnectString"), IIf(Session("gs_DataProvider").ToUpper() = "JET", DORVEDOR_DataBaseType.MSAccess, DORVEDOR_DataBaseType.SQL))
        objClone.ProjectID = txtProject.Text.Trim()
        objClone.ProjectGroupID = ddProjectGroup.SelectedValue
        objClone.Clone()
        objClone.CloseDBConnection()
        ' Records the source project, then the startup script refreshes the opener window when it
        ' exposes RefreshOpener and closes the pop-up.
        Session("NewPCloneID") = txtProject.Text.Trim()
        Page.ClientScript.RegisterStartupScript(GetType(ProjectClone), "Close", "<script language=Javascript> if (window.opener && window.opener.RefreshOpener) window.opener.RefreshOpener(); window.close(); </script>")
    End Sub
End Class
