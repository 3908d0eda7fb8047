Imports System.Web

''' <summary>
''' Test-only page (written into the site by the reports tests): hands a report over to the viewer the
''' way a page's Print button does — puts the query string's values into the Session (True/False as
''' flags), then gp_OpenReport(report, …, True, False).
''' </summary>
Public Class ReportHandOver
    Inherits UI.Page

    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        For Each key As String In Request.QueryString.AllKeys
            Dim value As String = Request.QueryString(key)
            If key <> "report" Then Session(key) = If(value = "True" Or value = "False", CObj(CBool(value)), value)
        Next
        GALNOREX.mdlGProc.gp_OpenReport(Request.QueryString("report"), Session, Me, True, False)
    End Sub
End Class
