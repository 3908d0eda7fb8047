Imports System.Data.OleDb
Imports System.Web.UI.WebControls

''' <summary>
''' TimeExpense/SubmitForm.aspx: shows the entries a page hands over in Session (SubmitTEIDs from
''' the week view and the simple time card, SubmitELIDs from the expense log; SIMPLETE and FROM_*
''' name the page); Submit marks them submitted (ApprovalStatus = 1) and goes back to that page,
''' Cancel goes back without a change. The hand-over is read once, on the first load.
''' </summary>
Public Class SubmitForm
    Inherits System.Web.UI.Page

    Protected WithEvents gridSubmit As DataGrid
    Protected WithEvents lblMessage As Label
    Protected WithEvents cmdSubmit As Button
    Protected WithEvents cmdCancel As Button

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A Session ID that doesn't match the current session counts as expired. A message is
        ' written and Response.End stops the request.
        If Session("ID") <> Session.SessionID Then
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' Post-backs skip the rest: the hand-over was moved to ViewState on the first load, and
        ' its Session keys are gone.
        If IsPostBack Then Return

        ' Any FROM_EL flag makes this an expense submission; the time card flags only choose the
        ' return page.
        Dim isExpense As Boolean = Session("FROM_EL1") = True Or Session("FROM_EL2") = True Or Session("FROM_EL3") = True
        Dim ids As String() = Session(IIf(isExpense, "SubmitELIDs", "SubmitTEIDs"))
        ' The simple time card flags take precedence. With both a FROM_TCSV flag and a FROM_EL
        ' flag set, the rows are expenses but Submit returns to SimpleTE.aspx.
        If Session("SIMPLETE") = True Or Session("FROM_TCSV1") = True Or Session("FROM_TCSV2") = True Or Session("FROM_TCSV3") = True Then
            ViewState("ReturnPage") = "SimpleTE.aspx"
        ElseIf isExpense Then
            ViewState("ReturnPage") = "EL1.aspx"
        Else
            ViewState("ReturnPage") = "TC2.aspx"
        End If
        ViewState("IsExpense") = isExpense
        ' Nothing becomes an empty array, so EntriesCommand can test Length.
        ViewState("IDs") = IIf(ids Is Nothing, New String() {}, ids)
        ' Removing every hand-over key makes a later visit start empty instead of reusing these
        ' IDs.
        For Each key As String In {"SubmitTEIDs", "SubmitELIDs", "SIMPLETE", "FROM_TCSV1", "FROM_TCSV2", "FROM_TCSV3", "FROM_EL1", "FROM_EL2", "FROM_EL3", "FROM_TCWV1", "FROM_TCWV2", "FROM_TCWV3"}
            Session.Remove(key)
        Next

        Dim cmd As OleDbCommand = EntriesCommand(IIf(isExpense, _
            "SELECT ELID, ELDate, EmployeeID, ProjectID, ExpID, ELDescription, ELUnits, ELCost, ApprovalStatus FROM ExpenseLog WHERE ELID IN ({0}) ORDER BY ELDate", _
            "SELECT TEID, TEDate, EmployeeID, ProjectID, ActivityID, TEDescription, aHours, ApprovalStatus FROM TimeEntry WHERE TEID IN ({0}) ORDER BY TEDate"))
        Dim t As New DataTable
        If cmd IsNot Nothing Then
            ' The adapter's command is replaced by cmd so the ID parameters go with the query.
            Dim da As New OleDbDataAdapter(cmd.CommandText, cmd.Connection)
            da.SelectCommand = cmd
            da.Fill(t)
        End If
        gridSubmit.DataSource = t
        gridSubmit.DataBind()
        If t.Rows.Count = 0 Then
            lblMessage.Text = "There are no entries to submit."
            cmdSubmit.Enabled = False
        Else
            lblMessage.Text = t.Rows.Count & " entries will be submitted."
            ' The employee of the first row is kept so that it can be passed back to the expense
            ' log after Submit.
            ViewState("EmployeeID") = t.Rows(0)("EmployeeID") & ""
        End If
    End Sub

    ''' <summary>The statement with one parameter per handed-over ID in place of {0}; Nothing when there are none.</summary>
    Private Function EntriesCommand(ByVal pSQL As String) As OleDbCommand
        ' For example, three IDs give IN (?, ?, ?) with three @ID parameters. OleDb binds them by
        ' position, so the equal names don't matter.
        Dim ids As String() = ViewState("IDs")
        If ids.Length = 0 Then Return Nothing
        Dim cmd As New OleDbCommand(String.Format(pSQL, String.Join(", ", Enumerable.Repeat("?", ids.Length))), Session("cnGlobal"))
        For Each id As String In ids
            cmd.Parameters.AddWithValue("@ID", id)
        Next
        Return cmd
    End Function

    Private Sub cmdSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSubmit.Click
        Dim cmd As OleDbCommand = EntriesCommand(IIf(ViewState("IsExpense"), _
            "UPDATE ExpenseLog SET ApprovalStatus = 1 WHERE ELID IN ({0})", _
            "UPDATE TimeEntry SET ApprovalStatus = 1 WHERE TEID IN ({0})"))
        ' With no IDs nothing runs and the page just redirects.
        If cmd IsNot Nothing Then cmd.ExecuteNonQuery()
        ' Only an expense submission passes the ShowSubmitted values back to the log page.
        If ViewState("IsExpense") Then
            Session("ShowSubmitted") = True
            Session("ShowSubmittedEmpID") = ViewState("EmployeeID")
        End If
        Response.Redirect(ViewState("ReturnPage"))
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Response.Redirect(ViewState("ReturnPage"))
    End Sub

End Class
