Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.IO
Imports System.Web.UI.Page

Partial Public Class Project
    Inherits System.Web.UI.Page
#Region " Variables "
#End Region

#Region " Option Procedures "
    ''' <summary>
    ''' Checks for at least one employee and then at least one client whose Status is null or
    ''' 'Active'. If either count is below one, it writes a message with a link back to
    ''' wbfrmMain.aspx and ends the response. Each check runs its query twice, once for the null
    ''' test and once for the comparison.
    ''' </summary>
    Private Sub ff_Emp_Cli_Exists()
        Dim MyCmd As New OleDbCommand

        MyCmd.CommandText = "SELECT COUNT(EmployeeID) FROM Employee WHERE Status Is NULL OR Status='Active';"
        ' The command borrows the connection kept in Session("cnGlobal"); ExecuteScalar needs that
        ' connection to be open already.
        MyCmd.Connection = CType(Session("cnGlobal"), OleDbConnection)
        If IsDBNull(MyCmd.ExecuteScalar) Or MyCmd.ExecuteScalar < 1 Then
            Response.Write("<P><P><B><CENTER><FONT Face= 'Arial' color ='Blue'>There are no Employees in your VelroVio data file.</B></FONT><br><P><P>If Employee(s) exist then make sure at least one Employee is having Status: Active prior to using Webi Project<BR> <P><A href ='wbfrmMain.aspx'>Try Again</A></CENTER>")
            ' The command is disposed before Response.End because Response.End stops the request,
            ' so the Dispose at the bottom is never reached on this path.
            MyCmd.Dispose()
            Response.End()
        End If
        ' The same command and connection are reused with new text, so the client count is only
        ' checked once an active employee has been found.
        MyCmd.CommandText = "SELECT COUNT(ClientID) FROM Client WHERE Status IS Null OR Status='Active';"
        If IsDBNull(MyCmd.ExecuteScalar) Or MyCmd.ExecuteScalar < 1 Then
            Response.Write("<P><P><B><CENTER><FONT Face= 'Arial' color ='Blue'>There are no Clients in your VelroVio data file.</B></FONT><br><P><P>If Client(s) exist then make sure at least one Client is having Status: Active prior to using Webi Project<BR> <P><A href ='wbfrmMain.aspx'>Try Again</A></CENTER>")
            MyCmd.Dispose()
            Response.End()
        End If
        MyCmd.Dispose()
    End Sub
#End Region

#Region " Button Procedure "
    ''' <summary>
    ''' Runs the shared new-record setup, then disables both the button and the link so another new
    ''' record cannot be started until the page state is reset.
    ''' </summary>
    Private Sub lnkNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        fp_ClickNew()
        cmdNew.Enabled = False
        lnkNew.Enabled = False
    End Sub
    ''' <summary>
    ''' Cancels, resets to the new-record state, and then turns clone and group back on according to
    ''' the session permission flags. The group button is set both on the server and by a startup
    ''' script that finds 'cmdGroup' and does nothing if it is absent. Both branches use the same
    ''' script key, so only one script is registered per request.
    ''' </summary>
    Private Sub lnkCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        fp_CancelCP()
        fp_ClickNew()
        cmdClone.Enabled = CBool(Session("AllowAddNew_Proj"))
        lnkClone.Enabled = CBool(Session("AllowAddNew_Proj"))
        If Session("AllowGroupToUse_Proj") = True Then
            Page.ClientScript.RegisterStartupScript(GetType(Project), "Group Button", "<script language=Javascript> var g = document.getElementById('cmdGroup'); if (g) g.disabled = false; </script>")
        Else
            Page.ClientScript.RegisterStartupScript(GetType(Project), "Group Button", "<script language=Javascript> var g = document.getElementById('cmdGroup'); if (g) g.disabled = true; </script>")
        End If
        cmdGroup.Enabled = CBool(Session("AllowGroupToUse_Proj"))
        lnkGroup.Enabled = CBool(Session("AllowGroupToUse_Proj"))
    End Sub

#End Region

#Region " Applications Procedures "
    ''' <summary>
    ''' Filters the project grid on the current sort column with a LIKE match and counts the matches
    ''' first. No matches gives an alert and reloads the list without a filter. Otherwise the
    ''' filtered rows are loaded starting from the first page.
    ''' </summary>
    Private Sub cmdFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFind.Click
        Dim cmdf As OleDbCommand
        Dim nRecs As Integer

        ' With no sort field chosen, searches match against ProjectID.
        If Session("ProjectSortField") = "" Then Session("ProjectSortField") = "ProjectID"
        Session("ProjectMode") = ""
        If txtFind.Text <> "" Then
            ' For example, a search for ab'c with sort field ProjectID gives " WHERE (ProjectID
            ' Like '%ab''c%') ", with the quote doubled.
            Session("fs_ProjectWhere") = " WHERE (" & Session("ProjectSortField") & " Like '%" & txtFind.Text.Replace("'", "''") & "%') "
        Else
            Session("fs_ProjectWhere") = ""
        End If
        ' The count uses the same WHERE clause as the data query, so the pager total matches the
        ' rows that are shown.
        cmdf = New OleDbCommand("SELECT COUNT(*) FROM Project " & Session("fs_ProjectWhere"), CType(Session("cnGlobal"), OleDbConnection))

        Try
            If Not IsDBNull(cmdf.ExecuteScalar) Then
                nRecs = cmdf.ExecuteScalar
                If nRecs = 0 Then
                    cmdf.Dispose()
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please search again for an item in Code:Sub format. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")
                    ' The fallback SQL leaves out the WHERE clause, and the search text and stored
                    ' filter are cleared below to match it.
                    Session("pfs_sSQL") = (Session("pfs_Select") & Session("pfs_OrderBy")) & ";"
                    gridProject.CurrentPageIndex = 0
                    ProjectTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), CStr(Session("pfs_sSQL")), 0, CShort(ddRows.SelectedValue), CInt(Session("MaximumRecords")), False)
                    BindGrid(gridProject, ProjectTable)
                    gridProject.SelectedIndex = -1
                    txtFind.Text = ""
                    Session("fs_ProjectWhere") = ""
                    Exit Sub
                Else
                    ' VirtualItemCount gives the grid the full match count for paging, because
                    ' only one page of rows is fetched.
                    gridProject.VirtualItemCount = nRecs
                    Session("pfs_sSQL") = (Session("pfs_Select") & Session("fs_ProjectWhere") & Session("pfs_OrderBy")) & ";"
                    gridProject.CurrentPageIndex = 0
                    ProjectTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), CStr(Session("pfs_sSQL")), 0, CShort(ddRows.SelectedValue), CInt(Session("MaximumRecords")), False)
                    BindGrid(gridProject, ProjectTable)
                    gridProject.SelectedIndex = -1
                End If
            Else
                ' A null count leaves the current grid rows in place, sets the item count to 1 and
                ' only shows an alert.
                nRecs = 1
                gridProject.VirtualItemCount = nRecs
                gridProject.SelectedIndex = -1
                Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")
            End If
            cmdf.Dispose()
            cmdf = Nothing
        Catch ex As Exception
            ' The WHERE clause has already been stored in the session when any failure reaches
            ' here.
            If cmdf IsNot Nothing Then cmdf.Dispose()
            Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('Your search could not be completed. Please check the search value and try again.'); </script>")
        End Try
    End Sub

#End Region

End Class
