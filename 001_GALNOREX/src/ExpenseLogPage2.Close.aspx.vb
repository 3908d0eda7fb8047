' Handles the page's close actions and restores a user's saved filter settings. Both close
' controls call one routine. It clears cached tables and this page's permission flags from the
' session, saves display settings, then registers a script that calls LogoutNavigator in the
' browser. The settings loader reads a comma-separated string stored under the upper-cased user
' ID. It applies each position to one control, and falls back to today's date when the string has
' too few values.
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.UI

Partial Public Class ExpenseLogPage2
    Inherits System.Web.UI.Page

    Private Sub fp_NavigateToHome()
        'Navigate to home page.
        On Error Resume Next
        _dataTable = Nothing : _employeeTable = Nothing : dt_Proj = Nothing : dt_Expense = Nothing

        Session.Remove("giELAllowUpdate")
        Session.Remove("giELAllowDelete")
        Session.Remove("giELReadAllEmpData")
        Session.Remove("giELAccesTopEval")
        Session.Remove("giELAllowPrint")
        Session.Remove("giELAccesBillCol")
        Session.Remove("giELAllowRemb")
        Session.Remove("giELAllowMarkPaid")
        Session.Remove("giELAllowPost")
        Session.Remove("giELAllowMemo")
        Session.Remove("gi_ELAllowBilledEdit")
        Session.Remove("gi_ELAllowPostedEdit")
        Session.Remove("giELAllowAddNew")
        Session.Remove("giELPostWhenEmpIsMgr")
        Session.Remove("gi_ELAllowDescriptionEdit")
        Session.Remove("HideTaxFieldforExpE")

        Session.Remove("gs_ELFocusID")

        ' Settings are saved while the controls still hold their values; leaving the page happens
        ' only in the browser once the registered script runs.
        fp_SaveDisplaySettings()
        MaintainScrollPositionOnPostBack = False
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseLogPage2), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")

    End Sub
    Private Sub fp_GetLastUserInfo()
        Dim sUserName As String
        Dim sSettings As String
        Dim vSplit As String()

        sUserName = UCase(Session("gs_UserID"))
        sSettings = gf_GetSettings(Session("cnGlobal"), "EL_DisplaySettings", "0", True, sUserName)

        vSplit = Split(sSettings, ",")

        ' This needs at least four entries. Each entry after the first has its own Try, so a
        ' missing or invalid one leaves its control unchanged. For "1,ABC,2,5", the day, year,
        ' rows and filter steps throw and are ignored.
        If UBound(vSplit) > 2 Then
            cmbViewBy.SelectedIndex = vSplit(0)
            ' The employee or project text is restored only for users allowed to read all
            ' employees' data.
            If Session("giELReadAllEmpData") = False Then
            Else
                Try
                    txtEmpProj.Text = vSplit(1)
                Catch
                End Try
            End If
            Try
                cmbPeriod.SelectedIndex = vSplit(2)
            Catch
            End Try

            Try
                ddMonth.SelectedIndex = vSplit(3)
            Catch
            End Try

            Try
                ddDay.SelectedIndex = vSplit(4)
            Catch
            End Try

            Try
                ddYear.SelectedIndex = vSplit(5)
            Catch
            End Try
            Try
                ddRows.SelectedIndex = vSplit(6)
            Catch
            End Try
            Try
                chkFilters.Checked = vSplit(7)
            Catch ex As Exception

            End Try
        Else
            Try
                ' List indexes start at zero, so 15 June selects month index 5 and day index 14,
                ' while the year is matched by value.
                ddMonth.SelectedIndex = Date.Now.Month - 1
                ddDay.SelectedIndex = Date.Now.Day - 1
                ddYear.SelectedValue = Date.Now.Year
            Catch ex As Exception

            End Try

        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        Call fp_NavigateToHome()
    End Sub

    Private Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        Call fp_NavigateToHome()
    End Sub
End Class
