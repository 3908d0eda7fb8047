' Handles the events of the invoice review page: refreshing, sorting, paging and resizing the
' invoice grid, switching between draft and posted invoices, sending the user to filter pages and
' back, and working out and saving late fees. Every grid rebind reads the same cached DataTable
' from Session("dtIR") and then calls fp_FillInvNoGridColumn. Selections are kept across postbacks
' by rebuilding the list boxes from filter text boxes or posted form values. Permission flags are
' loaded into Session by fp_GetIRSecurity.
Imports System
Imports System.Data
Imports System.Math
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Drawing
Imports System.Web.UI.WebControls

Partial Public Class InvReview
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds the named multi-select list from the most recent selection and marks every rebuilt
    ''' item as selected. For project, PM and client, a checked filter box with text that is not an
    ''' "Items Selected" summary takes priority. Otherwise the list's own posted form value is used,
    ''' which arrives as one comma-joined string. Names that do not match any case are ignored.
    ''' </summary>
    Private Sub fp_keepListsAlive(ByVal lstName As String)
        Select Case lstName
            Case "lstMatch"
                If chkProj.Checked = True And txtProj.Text.Trim <> "" And InStr(txtProj.Text.Trim, "Items Selected") < 1 Then
                    ' ";." is appended before splitting so the last fragment always qualifies
                    ' below. For example "A;.x,B" becomes "A;.x,B;.", which splits into "A;.x" and
                    ' "B;.", and both are kept.
                    getProjectIds = Split(txtProj.Text.Trim & ";.", ",")
                    lstMatch.Items.Clear()
                    If getProjectIds.Length > 0 Then
                        For i = 0 To getProjectIds.Length - 1
                            ' Only fragments that contain ";." become list items. The same filter
                            ' is used for every list except lbInvNo.
                            If InStr(getProjectIds(i), ";.") > 0 Then
                                lstMatch.Items.Add(getProjectIds(i))
                            End If
                        Next i
                        For i = 0 To lstMatch.Items.Count - 1
                            lstMatch.Items(i).Selected = True
                        Next i
                    End If
                ElseIf Not Request.Form(lstName) Is Nothing Then
                    ' This is the fallback when the filter box is unchecked, empty or only holds a
                    ' summary. The posted value of a multi-select list holds its selected values
                    ' joined with commas.
                    getProjectIds = Split(Request.Form(lstName), ",")
                    lstMatch.Items.Clear()
                    If getProjectIds.Length > 0 Then
                        For i = 0 To getProjectIds.Length - 1
                            If InStr(getProjectIds(i), ";.") > 0 Then
                                lstMatch.Items.Add(getProjectIds(i))
                            End If
                        Next i
                        For i = 0 To lstMatch.Items.Count - 1
                            lstMatch.Items(i).Selected = True
                        Next i
                    End If
                End If
            Case "lbPM"
                If chkPM.Checked = True And txtPM.Text.Trim <> "" And InStr(txtPM.Text.Trim, "Items Selected") < 1 Then
                    getEmplyeeIds = Split(txtPM.Text.Trim & ";.", ",")
                    lbPM.Items.Clear()
                    If getEmplyeeIds.Length > 0 Then
                        For i = 0 To getEmplyeeIds.Length - 1
                            If InStr(getEmplyeeIds(i), ";.") > 0 Then
                                lbPM.Items.Add(getEmplyeeIds(i))
                            End If
                        Next i
                        For i = 0 To lbPM.Items.Count - 1
                            lbPM.Items(i).Selected = True
                        Next i
                    End If
                ElseIf Not Request.Form(lstName) Is Nothing Then
                    getEmplyeeIds = Split(Request.Form(lstName), ",")
                    lbPM.Items.Clear()
                    If getEmplyeeIds.Length > 0 Then
                        For i = 0 To getEmplyeeIds.Length - 1
                            If InStr(getEmplyeeIds(i), ";.") > 0 Then
                                lbPM.Items.Add(getEmplyeeIds(i))
                            End If
                        Next i
                        For i = 0 To lbPM.Items.Count - 1
                            lbPM.Items(i).Selected = True
                        Next i
                    End If
                End If
            Case "lbClient"
                If chkClient.Checked = True And txtClient.Text.Trim <> "" And InStr(txtClient.Text.Trim, "Items Selected") < 1 Then
                    getClientIds = Split(txtClient.Text.Trim & ";.", ",")
                    lbClient.Items.Clear()
                    If getClientIds.Length > 0 Then
                        For i = 0 To getClientIds.Length - 1
                            If InStr(getClientIds(i), ";.") > 0 Then
                                lbClient.Items.Add(getClientIds(i))
                            End If
                        Next i
                        For i = 0 To lbClient.Items.Count - 1
                            lbClient.Items(i).Selected = True
                        Next i
                    End If
                ElseIf Not Request.Form(lstName) Is Nothing Then
                    getClientIds = Split(Request.Form(lstName), ",")
                    lbClient.Items.Clear()
                    If getClientIds.Length > 0 Then
                        For i = 0 To getClientIds.Length - 1
                            If InStr(getClientIds(i), ";.") > 0 Then
                                lbClient.Items.Add(getClientIds(i))
                            End If
                        Next i
                        For i = 0 To lbClient.Items.Count - 1
                            lbClient.Items(i).Selected = True
                        Next i
                    End If
                End If
            Case "lbInvNo"
                ' Invoice numbers are rebuilt from every posted fragment, without the ";." filter
                ' used by the other lists.
                If Not Request.Form(lstName) Is Nothing Then
                    getInvNums = Split(Request.Form(lstName), ",")
                    lbInvNo.Items.Clear()
                    If getInvNums.Length > 0 Then
                        For i = 0 To getInvNums.Length - 1
                            lbInvNo.Items.Add(getInvNums(i))
                        Next i
                        For i = 0 To lbInvNo.Items.Count - 1
                            lbInvNo.Items(i).Selected = True
                        Next i
                    End If
                End If
            Case "lbPG"
                If Not Request.Form(lstName) Is Nothing Then
                    getPGIds = Split(Request.Form(lstName), ",")
                    lbPG.Items.Clear()
                    If getPGIds.Length > 0 Then
                        For i = 0 To getPGIds.Length - 1
                            If InStr(getPGIds(i), ";.") > 0 Then
                                lbPG.Items.Add(getPGIds(i))
                            End If
                        Next i
                        For i = 0 To lbPG.Items.Count - 1
                            lbPG.Items(i).Selected = True
                        Next i
                    End If
                End If
            Case "lbCG"
                If Not Request.Form(lstName) Is Nothing Then
                    getCGIds = Split(Request.Form(lstName), ",")
                    lbCG.Items.Clear()
                    If getCGIds.Length > 0 Then
                        For i = 0 To getCGIds.Length - 1
                            If InStr(getCGIds(i), ";.") > 0 Then
                                lbCG.Items.Add(getCGIds(i))
                            End If
                        Next i
                        For i = 0 To lbCG.Items.Count - 1
                            lbCG.Items(i).Selected = True
                        Next i
                    End If
                End If
        End Select

    End Sub
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_NavigateToHome()
    End Sub

    Private Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_NavigateToHome()
    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh.Click
        fp_RetrieveInvoices()
    End Sub

    Private Sub ddRows_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged

        ' The page index goes back to 0 because a larger page size can leave the old index past
        ' the last page.
        gridIR.CurrentPageIndex = 0
        gridIR.PageSize = CInt(ddRows.SelectedValue)
        gridIR.SelectedIndex = -1
        ' The grid is rebound from the cached table instead of querying again, so rows edited in
        ' the session (for example late fees) are shown as stored there.
        GlobalProcedures.BindGrid(gridIR, CType(Session("dtIR"), DataTable))
        fp_FillInvNoGridColumn()

    End Sub

    Private Sub gridIR_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridIR.PageIndexChanged
        On Error Resume Next
        ' The new page index is set before binding so the DataGrid renders the requested page.
        ' Clearing SelectedIndex keeps a row from staying highlighted on a page it no longer
        ' belongs to.
        gridIR.CurrentPageIndex = e.NewPageIndex
        gridIR.SelectedIndex = -1
        GlobalProcedures.BindGrid(gridIR, CType(Session("dtIR"), DataTable))
        fp_FillInvNoGridColumn()
        gridIR.SelectedIndex = -1

    End Sub
    Private Sub gridIR_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridIR.ItemDataBound
        Select Case e.Item.ItemType
            ' Only data rows are handled. Header, footer and pager rows have no invoice number
            ' box.
            Case ListItemType.Item, ListItemType.AlternatingItem, ListItemType.EditItem
                If Not e.Item.FindControl("txtInvoiceNo") Is Nothing Then
                    ' The rendered ClientID is passed to the script, not the server ID, so the
                    ' browser-side validator and focus handler can find this row's text box.
                    CType(e.Item.FindControl("txtInvoiceNo"), TextBox).Attributes.Add("onchange", "javascript: txtIsValidInvNo('" & CType(e.Item.FindControl("txtInvoiceNo"), TextBox).ClientID & "');")
                    CType(e.Item.FindControl("txtInvoiceNo"), TextBox).Attributes.Add("onfocus", "javascript: txtBoxFocused('" & CType(e.Item.FindControl("txtInvoiceNo"), TextBox).ClientID & "');")
                    CType(e.Item.FindControl("txtInvoiceNo"), TextBox).Style.Add("width", "72px")
                End If
        End Select
    End Sub

    Private Sub cmdReverse_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdReverse.Click
        fp_ReverseInvoice()
    End Sub

    Private Sub lnkReverse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkReverse.Click
        fp_ReverseInvoice()
    End Sub

    Private Sub cmdMarkPrinted_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdMarkPrinted.Click
        fp_MarkPrinted()
    End Sub

    Private Sub gridIR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridIR.SelectedIndexChanged

        fp_FloodSessionVariables()

    End Sub

    Private Sub chkDraftInv_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDraftInv.CheckedChanged
        On Error Resume Next
        ' Switching modes clears the invoice number filter, because numbers from one mode do not
        ' apply to the other.
        txtInvNo.Text = ""
        chkInv.Checked = False
        ' The draft flag is stored in Session so other code in the session can tell which mode is
        ' active.
        Session("IsDraft") = chkDraftInv.Checked
        ' Draft mode clears and disables the printed, unprinted, ISC and ISO filters, and relabels
        ' the mark-printed action to process drafts. In draft mode the combos are refilled before
        ' the retrieve; in the other mode the retrieve runs first.
        If chkDraftInv.Checked = True Then
            chkPrinted.Checked = False
            chkPrinted.Enabled = False
            chkUnprinted.Checked = False
            chkUnprinted.Enabled = False
            chkISC.Checked = False
            chkISC.Enabled = False
            chkISO.Checked = False
            chkISO.Enabled = False
            cmdMarkPrinted.ToolTip = "Click to Process Selected Draft Invoice(s)"
            lnkMarkPrinted.Text = "Process Inv"
            lnkMarkPrinted.ToolTip = "Click to Process Selected Draft Invoice(s)"
            fp_FillInvoiceCombos(True)
            fp_RetrieveInvoices()
        Else
            ' These filters are enabled again but keep whatever checked state they now have.
            chkPrinted.Enabled = True
            chkUnprinted.Enabled = True
            chkISC.Enabled = True
            chkISO.Enabled = True
            fp_RetrieveInvoices()
            cmdMarkPrinted.ToolTip = "Post Selected Invoices"
            lnkMarkPrinted.Text = "Post"
            lnkMarkPrinted.ToolTip = "Post Selected Invoices"
            fp_FillInvoiceCombos(False)
        End If

    End Sub

    Private Sub cmdUpdateInvNo_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdateInvNo.Click
        fp_UpdateInvNo()
    End Sub

    Private Sub lnkUpdateInvNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkUpdateInvNo.Click
        fp_UpdateInvNo()
    End Sub

    Private Sub lnkMarkPrinted_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkMarkPrinted.Click
        fp_MarkPrinted()
    End Sub

    Private Sub gridIR_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridIR.SortCommand

        Dim strSortExpression As String = String.Empty
        Dim dvTemp As DataView = Nothing

        Try

            ' Clicking the column of the previous sort flips its direction, and any other column
            ' starts ascending. For example, clicking Date gives "Date ASC", clicking it again
            ' gives "Date DESC", and clicking Client then gives "Client ASC".
            If Session("IR_LastSortField") = e.SortExpression.ToString Then
                If Session("IR_LastSortOrder") = "ASC" Then
                    strSortExpression = e.SortExpression.ToString & " DESC"
                    Session("IR_LastSortOrder") = "DESC"
                Else
                    strSortExpression = e.SortExpression.ToString & " ASC"
                    Session("IR_LastSortOrder") = "ASC"
                End If
            Else
                strSortExpression = e.SortExpression.ToString & " ASC"
                Session("IR_LastSortOrder") = "ASC"
            End If

            ' The sort is applied through a DataView over the cached table, so the rows in
            ' Session("dtIR") keep their stored order.
            dvTemp = New DataView(CType(Session("dtIR"), DataTable))
            dvTemp.Sort = strSortExpression
            gridIR.SelectedIndex = -1
            gridIR.DataSource = dvTemp
            gridIR.DataBind()
            ' The sort field is saved only after a successful bind, so a failed sort does not
            ' change how the next click toggles.
            Session("IR_LastSortField") = e.SortExpression.ToString
            fp_FillInvNoGridColumn()

        Catch ex As Exception

        Finally
            dvTemp.Dispose()
        End Try

    End Sub

    Private Sub lnkProjFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkProjFilter.Click

        ' ReturnURL is saved and display settings are stored before redirecting, because
        ' Response.Redirect ends this request and the filter page uses ReturnURL to come back
        ' here.
        Session("ReturnURL") = "Billing/InvReview.aspx"
        fp_SaveDisplaySettings()
        Response.Redirect("../FilterPageProjectBI.aspx")

    End Sub

    Private Sub lnkClientFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClientFilters.Click

        Session("ReturnURL") = "Billing/InvReview.aspx"
        fp_SaveDisplaySettings()
        Response.Redirect("../FilterPageClient.aspx")

    End Sub

    Private Sub lnkPMFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkPMFilters.Click

        Session("ReturnURL") = "Billing/InvReview.aspx"
        fp_SaveDisplaySettings()
        Response.Redirect("../FilterPageEmployee.aspx")

    End Sub

    Private Sub chkFilters_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFilters.CheckedChanged

        fp_FloodDropDownCombos()

    End Sub

    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        ' CalledFrom is set before opening the "IR" report so the report can tell which page
        ' started it.
        Session("CalledFrom") = "Billing\InvReview.aspx"
        gp_OpenReport("IR", Session, Page, True, False)

    End Sub
    Private Sub lnkPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        Session("CalledFrom") = "Billing\InvReview.aspx"
        gp_OpenReport("IR", Session, Page, True, False)

    End Sub

    Private Sub lnkRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkRefresh.Click
        fp_RetrieveInvoices()
    End Sub
    Private Sub lnkCalLateFee_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCalLateFee.Click

        ' A grid row must be selected, because the fee is worked out for that row only.
        If gridIR.SelectedIndex < 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Select at least one row'); </script>")
            Return
        End If
        Dim dt As DataTable = Session("dtIR")
        ' The grid row is matched to its DataTable row by the Row column, using the text of the
        ' row's first cell. Only the first match is used.
        Dim dr() As DataRow = dt.Select("Row=" & gridIR.Items(gridIR.SelectedIndex).Cells(0).Text)
        Try
            dr(0).BeginEdit()
            Dim dt1 As String
            ' The apply date is built from the dropdowns in the same order that ff_CalcLateFee
            ' uses, so the saved date agrees with the date used in the calculation.
            If System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then
                dt1 = ddLFDay.SelectedValue & "/" & ddLFMonth.SelectedValue & "/" & ddLFYear.SelectedValue
            Else
                dt1 = ddLFMonth.SelectedValue & "/" & ddLFDay.SelectedValue & "/" & ddLFYear.SelectedValue
            End If
            ' Balances of 0.009 or less are treated as paid, so they get no fee.
            If CDbl(dr(0)("Balance")) > 0.009 Then
                ' A fee is computed only when both the grace-days value and the rate value are
                ' present. Otherwise the fee is "0".
                If dr(0)("ProjectIRateDays") <> "" And dr(0)("ProjectIRate") <> "" Then
                    ' The fee is computed on the row's Balance column, dated from the invoice Date
                    ' column and measured up to the apply date from the dropdowns.
                    dr(0)("Late Fee") = ff_CalcLateFee(dr(0)("Balance"), dr(0)("ProjectIRateDays"), dr(0)("ProjectIRate"), dr(0)("Date"), True)
                    ' The late fee already received is subtracted, so the value stored is the
                    ' amount still owed.
                    dr(0)("Late Fee") = CDec(dr(0)("Late Fee")) - CDec(dr(0)("LateFeeRecd"))
                    dr(0)("Late Fee") = FormatNumber(dr(0)("Late Fee"), 2)
                Else
                    dr(0)("Late Fee") = "0"
                End If
            Else
                dr(0)("Late Fee") = "0"
            End If
            ' Cell 9 of the selected grid row is updated directly, so the new fee is shown without
            ' rebinding.
            gridIR.Items(gridIR.SelectedIndex).Cells(9).Text = FormatCurrency(dr(0)("Late Fee").ToString, 2)

            ' The fee is written to TransactionTable only when chkLateFee is checked. Otherwise
            ' the change stays in the session table.
            If chkLateFee.Checked Then
                Dim SQL As String
                ' A normal invoice row is matched by its project ID and invoice number. A "JOINT
                ' INV" row is matched by the first ID in its "|"-separated ProjIDJoint value, and
                ' only joint-invoice transactions (TransactionJointInv = -1) are updated. In both
                ' cases the update is limited to rows with no PayID.
                If dr(0)("Project ID") <> "JOINT INV" Then
                    SQL = "UPDATE TransactionTable SET LateFeeAmt=" & CDec(dr(0)("Late Fee")) & ", LateFeeDate='" & CDate(dt1) & "' WHERE ProjectID ='" & Replace(dr(0)("Project ID").ToString, "'", "''") & "' AND TransactionInvNum = '" & Replace(dr(0)("Inv#").ToString, "'", "''") & "' AND PayID IS NULL;"
                Else
                    Dim arrTransProjID() As String = Split(dr(0)("ProjIDJoint"), "|")
                    SQL = "UPDATE TransactionTable SET LateFeeAmt=" & CDec(dr(0)("Late Fee")) & ", LateFeeDate='" & CDate(dt1) & "' WHERE ProjectID ='" & Replace(arrTransProjID(0), "'", "''") & "' AND TransactionInvNum = '" & Replace(dr(0)("Inv#").ToString, "'", "''") & "' AND PayID IS NULL AND TransactionJointInv = -1;"
                End If
                Dim cnWrite As OleDbConnection = Session("cnGlobal")
                gf_ExecuteQuery(cnWrite, SQL)
            End If
            dr(0).EndEdit()
            ' The edited table is put back into Session so later rebinds, sorts and paging show
            ' the new fee.
            Session("dtIR") = dt
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('The late fee could not be calculated or saved.'); </script>")
        End Try
    End Sub
    ''' <summary>
    ''' Counts the days from invdate either to the dropdown apply date or to now, and returns the
    ''' fee as a string. A fee is charged only when the day count is strictly greater than
    ''' iratedays. The fee is then worked out on all overdue days, not only the days past that
    ''' limit. For example, balance 1000, 40 days, irate 1.5 and iratedays 30 give 1000 * (40 * 1.5)
    ''' / 3000 = 20.
    ''' </summary>
    Private Function ff_CalcLateFee(ByVal balance As String, ByVal iratedays As String, ByVal irate As String, ByVal invdate As Date, Optional ByVal UseApplyDate As Boolean = False) As String
        Dim iCalcOverdueDays As Integer
        Dim lateFee As Double
        If UseApplyDate Then
            Dim strApplyDate As String
            ' The day, month and year dropdowns are joined in the order the current culture
            ' parses, so CDate reads them correctly. A day-first pattern gets day first; every other
            ' pattern gets month first.
            If System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then
                strApplyDate = ddLFDay.SelectedValue & "/" & ddLFMonth.SelectedValue & "/" & ddLFYear.SelectedValue
            Else
                strApplyDate = ddLFMonth.SelectedValue & "/" & ddLFDay.SelectedValue & "/" & ddLFYear.SelectedValue
            End If
            iCalcOverdueDays = DateDiff("d", invdate, CDate(strApplyDate))
        Else
            iCalcOverdueDays = DateDiff("d", invdate, Now())
        End If
        ' When the day count equals iratedays exactly, the fee is "0".
        If (iCalcOverdueDays > CDbl(iratedays)) Then
            lateFee = CDbl(CStr((CDbl(balance) * (iCalcOverdueDays * CDbl(irate))) / 3000))
            ff_CalcLateFee = CStr(lateFee)
        Else
            ff_CalcLateFee = "0"
        End If
    End Function


#Region " Check Security EditMode Subs "

    ''' <summary>
    ''' Decides what the user may do on this page and stores each right as a Session flag for the
    ''' rest of the page to check. If the main IR flag is off, or the read right is denied, a
    ''' message is written and the response ends.
    ''' </summary>
    Private Sub fp_GetIRSecurity(ByVal UID As String)

        If Session("MainSecurity_IR") = False Then
            MaintainScrollPositionOnPostBack = False
            Dim msg As String = "<center><font face=Arial><b>You don't have VelroVio permissions to access this page<br>" _
                              & "Please contact your System Administrator.<br>Thank You!"
            Response.Write(msg)
            Response.End()
        End If

        ' Every right starts as allowed. They are turned off only when security is on and the
        ' matching settings character is 0.
        Dim allow(11) As Byte
        Session("AllowRead_IR") = True
        Session("AllowUpdate_IR") = True
        Session("AllowtoReverseInvs_IR") = True
        Session("AllowtoPrintPrevInvs_IR") = True
        Session("AllowEditMemo_IR") = True
        Session("AllowRUDAllEmpData_IR") = True
        Session("AllowEmailInvoices_IR") = True
        Session("AllowPrintStatements_IR") = True
        Session("AllowChangeInvNum_IR") = True

        If Session("gb_SecurityOn") = True Then

            Dim strBQSettings As String

            strBQSettings = gf_GetSecuritySettings(13, UID, Session("cnGlobal"), True)

            If Left(strBQSettings, 1) = "|" Then
                ' When the settings string starts with "|", its first and last characters are
                ' removed. For example, "|1|0|1|" becomes "1|0|1".
                strBQSettings = Mid(strBQSettings, 2, strBQSettings.Length - 2)
            End If

            Dim i As Int16 = 0
            Dim j As Int16 = 0
            ' Every second character is read, skipping the separators, so "1|0|1" gives
            ' allow(0)=1, allow(1)=0 and allow(2)=1. Only allow(0) through allow(8) are checked
            ' below.
            For i = 0 To Len(Trim(strBQSettings)) - 1 Step 2
                allow(j) = "1"
                allow(j) = strBQSettings.Substring(i, 1)
                j = j + 1
            Next

            If allow(0) = 0 Then Session("AllowRead_IR") = False
            ' Losing read access stops the page right here, before any update rights are looked
            ' at.
            If Session("AllowRead_IR") = False Then
                MaintainScrollPositionOnPostBack = False
                Dim msg As String = "<center><font face=Arial><b>You don't have VelroVio permissions to access this page<br>" _
                                  & "Please contact your System Administrator.<br>Thank You!"
                Response.Write(msg)
                Response.End()
            End If
            If allow(1) = 0 Then Session("AllowUpdate_IR") = False

            If allow(2) = 0 Then Session("AllowtoReverseInvs_IR") = False

            If allow(3) = 0 Then Session("AllowtoPrintPrevInvs_IR") = False
            If allow(4) = 0 Then Session("AllowEditMemo_IR") = False
            If allow(5) = 0 Then Session("AllowRUDAllEmpData_IR") = False
            If allow(6) = 0 Then Session("AllowEmailInvoices_IR") = False
            If allow(7) = 0 Then Session("AllowPrintStatements_IR") = False
            If allow(8) = 0 Then Session("AllowChangeInvNum_IR") = False

        End If

    End Sub

#End Region

    Protected Sub lnkClearall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClearall.Click
        ' Hides optional columns 11 to 16, unchecks their checkboxes to match, and hides the
        ' column picker panel.
        gridIR.Columns(11).Visible = False
        gridIR.Columns(12).Visible = False
        gridIR.Columns(13).Visible = False
        gridIR.Columns(14).Visible = False
        gridIR.Columns(15).Visible = False
        gridIR.Columns(16).Visible = False
        chkamount.Checked = False
        chkmst.Checked = False
        chkmet.Checked = False
        chktax.Checked = False
        chkduedate.Checked = False
        chkoverdue.Checked = False
        pnlShowTaxes.Style("visibility") = "hidden"
    End Sub

    Protected Sub lnkok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkok.Click
        ' Each checkbox controls one column: amount to 11, mst to 12, met to 13, tax to 14, due
        ' date to 15 and overdue to 16. Changing the checkbox order or the grid column order would
        ' break this pairing.
        gridIR.Columns(11).Visible = chkamount.Checked
        gridIR.Columns(12).Visible = chkmst.Checked
        gridIR.Columns(13).Visible = chkmet.Checked
        gridIR.Columns(14).Visible = chktax.Checked
        gridIR.Columns(15).Visible = chkduedate.Checked
        gridIR.Columns(16).Visible = chkoverdue.Checked
        pnlShowTaxes.Style("visibility") = "hidden"
    End Sub
End Class
