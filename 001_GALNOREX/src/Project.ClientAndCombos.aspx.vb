' Loads lookup data for the project page and pushes a changed client ID through related tables.
' Client, manager and top-level project lists are kept as tables in session, and fee schedule,
' expense schedule, budget, contact, term and currency drop-downs are bound. Queries run either on
' the shared OLE DB connection in Session("cnGlobal") or, through fp_GetDataTable, on a new
' adapter built from Session("gs_ConnectString"). Most lookup queries have two SQL spellings
' chosen by Session("gs_DataProvider"): "SQL" uses + and coalesce, and any other value uses & with
' double-quoted literals. Button handlers hand off to fp_Update, fp_SaveRecord and gp_OpenReport.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Partial Public Class Project
  Inherits System.Web.UI.Page

#Region "Web Form Designer Generated Code"

#End Region

#Region "       ** Private Functions/Subs **"


  ''' <summary>
  ''' Marks the current project's unbilled time entries (TEBill = 0) as billed (-1), but only those
  ''' whose activity has ActivityBillable = -1. The single ? marker is filled from
  ''' Session("ProjectID"), and any error is caught and discarded, so the caller gets no sign of
  ''' failure.
  ''' </summary>
  Private Sub fp_MarkTEasBillable(ByVal blnBillable As Boolean)
    Dim strSQL As String
    strSQL = "UPDATE TimeEntry SET TEBill = -1 WHERE ((ProjectID = ?"
    strSQL = strSQL & ") AND (TEBill = 0)  AND (ActivityID IN (SELECT ActivityID FROM "
    strSQL = strSQL & "Activity WHERE ActivityBillable = -1)));"
    Try
      Dim cmdUpdate As New OleDbCommand(strSQL, Session("cnGlobal"))
      cmdUpdate.Parameters.AddWithValue("@ProjectID", Convert.ToString(Session("ProjectID")))
      cmdUpdate.ExecuteNonQuery()
      cmdUpdate.Dispose()
    Catch ex As Exception
    Finally

    End Try
  End Sub
  ''' <summary>
  ''' Copies the client ID in txtClientAjax to three places for Session("ProjectID"): its
  ''' transactions, the project row, and the payments reached through those transactions' PayID. OLE
  ''' DB binds ? markers by position, so the AddWithValue order must match the marker order in each
  ''' statement. The three updates commit separately, and if one throws, the later ones are skipped
  ''' while the earlier ones stay applied.
  ''' </summary>
  Private Sub fp_UpdatedClientID()
    Dim strSQL1, strSQL2, strSQL3 As String
    Try
      strSQL1 = ""
      strSQL1 = "UPDATE TransactionTable SET TransactionTable.ClientID = ? "
      strSQL1 += "WHERE TransactionTable.ProjectID = ?;"
      Dim cmdUpdate1 As New OleDbCommand(strSQL1, Session("cnGlobal"))
      cmdUpdate1.Parameters.AddWithValue("@ClientID", txtClientAjax.Text)
      cmdUpdate1.Parameters.AddWithValue("@ProjectID", Convert.ToString(Session("ProjectID")))
      cmdUpdate1.ExecuteNonQuery()
      strSQL2 = "UPDATE Project SET Project.CliConID = ?,Project.ClientID=? "
      strSQL2 += "WHERE Project.ProjectID = ?;"
      Dim cmdUpdate2 As New OleDbCommand(strSQL2, Session("cnGlobal"))
      cmdUpdate2.Parameters.AddWithValue("@CliConID", txtClientAjax.Text)
      cmdUpdate2.Parameters.AddWithValue("@ClientID", txtClientAjax.Text)
      cmdUpdate2.Parameters.AddWithValue("@ProjectID", Convert.ToString(Session("ProjectID")))
      cmdUpdate2.ExecuteNonQuery()
      strSQL3 = "UPDATE Payment SET Payment.ClientID = ? "
      strSQL3 += "WHERE Payment.PayID IN "
      strSQL3 += "(SELECT TransactionTable.PayID FROM TransactionTable WHERE "
      strSQL3 += "TransactionTable.ProjectID = ?);"

      Dim cmdUpdate3 As New OleDbCommand(strSQL3, Session("cnGlobal"))
      cmdUpdate3.Parameters.AddWithValue("@ClientID", txtClientAjax.Text)
      cmdUpdate3.Parameters.AddWithValue("@ProjectID", Convert.ToString(Session("ProjectID")))
      cmdUpdate3.ExecuteNonQuery()
    Catch ex As Exception
    Finally

    End Try

  End Sub
  ''' <summary>
  ''' Builds three session tables for the page's pickers: ClientData, ManagerData and ProjPhaseData.
  ''' Each row's ID text joins key fields with ' || '. For example, client C01, Smith, Ann, Acme, E7
  ''' gives 'C01 || Smith || Ann || Acme || E7'. With FloodClientOnly set, only ClientData is
  ''' rebuilt. Each block has its own Try, so a failure in one does not stop the next.
  ''' </summary>
  Private Sub fp_PopulateAjaxTable(Optional ByVal FloodClientOnly As Boolean = False)
    Dim strSQL As System.String
    Dim strWhere As String = String.Empty
    Dim pvTable As System.Data.DataTable
    Try
      'Session("ClientData") =  DATA FROM Client Table
      If UCase(Session("gs_DataProvider")) = "SQL" Then
        ' On the SQL provider, coalesce turns null fields into empty strings so that one null
        ' column does not null out the whole ID text.
        strSQL = "SELECT ClientID, ClientID + ' || ' + coalesce(ClientLName,'') + ' || ' + coalesce(ClientFName,'')" & " + ' || ' +  coalesce(ClientCompany,'') + ' || ' + coalesce(EmployeeID,'') as ID "
      Else
        strSQL = "SELECT ClientID, ClientID & " & Chr(34) & " || " & Chr(34) & " " & " & ClientLName & " & Chr(34) & " || " & Chr(34) & "  " & " & ClientFName & " & Chr(34) & " || " & Chr(34) & " " & " & ClientCompany & " & Chr(34) & " || " & Chr(34) & " " & " & EmployeeID  as ID  "
      End If
      strSQL = strSQL & " FROM Client WHERE (Status = 'Active'  OR Status Is Null) "

      ' CLIENT_FILTERS is a per-user setting placed as-is inside IN(...). An empty setting leaves
      ' clients unrestricted.
      strWhere = gf_GetSettings(Session("cnGlobal"), "CLIENT_FILTERS", "", True, UCase(Session("gs_UserID")))
      If strWhere <> "" Then
        strSQL = strSQL & "AND ClientID IN(" & strWhere & ") "
      End If
      strSQL = strSQL & " ORDER BY ClientID;"

      pvTable = fp_GetDataTable(strSQL)
      ' A blank row at index 0 gives the picker an empty first choice. Only column 0 (ClientID) is
      ' set on it.
      Dim row As DataRow = pvTable.NewRow
      row.Item(0) = ""
      pvTable.Rows.InsertAt(row, 0)

      Session("ClientData") = pvTable
    Catch ex As Exception
    Finally
    End Try

    If FloodClientOnly = True Then
      Exit Sub
    End If

    ' ** Manager Data.
    Try

      strSQL = ""
      strWhere = ""

      'Session("ManagerData") =  DATA FROM Employee Table
      If UCase(Session("gs_DataProvider")) = "SQL" Then
        strSQL = "SELECT EmployeeID + ' || ' + coalesce(EmpLName,'') + ' || '  + coalesce(EmpFName,'')" & " + ' || ' + coalesce(EmpMI,'') + ' || ' +  coalesce(EmpTitle,'') as ID"
      Else
        strSQL = "SELECT EmployeeID & " & Chr(34) & " || " & Chr(34) & " & EmpLName & " & Chr(34) & " || " & Chr(34) & " " & " & EmpFName & " & Chr(34) & " || " & Chr(34) & " & EmpMI & " & Chr(34) & " || " & Chr(34) & " &  EmpTitle as ID"
      End If
      strSQL = strSQL & " FROM Employee WHERE ( IsSub <> -1 AND (Status IS NULL OR Status='Active')) "

      strWhere = gf_GetSettings(Session("cnGlobal"), "EMP_FILTERS", "", True, UCase(Session("gs_UserID")))

      ' A trailing comma would leave the IN list malformed, so it is cut, turning a,b, into a,b.
      If strWhere.EndsWith(",") Then strWhere = strWhere.Substring(0, strWhere.Length - 1)

      ' Unlike the client filter, the employee filter applies only while chkFilters is checked.
      If chkFilters.Checked = True Then
        If strWhere <> "" Then
          strSQL = strSQL & "AND EmployeeID IN(" & strWhere & ") "
        End If
      End If

      strSQL = strSQL & " ORDER BY EmployeeID;"

      pvTable = gf_GetDataTable(Session("CnGlobal"), strSQL, 1, 100, Session("MaximumRecords"), True)

      Session("ManagerData") = pvTable
      pvTable.Dispose()

    Catch ex As Exception
    Finally
    End Try

    ' ** Project Phase
    Try

      strSQL = ""
      If UCase(Session("gs_DataProvider")) = "SQL" Then
        strSQL = "SELECT ProjectID + ' || ' + coalesce(ProjectName,'')  AS ID FROM Project "
      Else
        strSQL = "SELECT ProjectID & " & Chr(34) & " || " & Chr(34) & " " & " & ProjectName  AS ID " & "  FROM Project "
      End If

      ' Keeps top-level projects only: those with a null or empty parent ID, or with
      ' ProjectIsPhase = 0.
      strSQL = strSQL & " WHERE (ParentProjectID IS NULL OR ParentProjectID = '' OR ProjectIsPhase=0) "

      ' Users without the read/update/delete-all right, other than SUPERVISOR, see only projects
      ' whose EmployeeID equals their user ID. Single quotes are doubled so the ID stays inside
      ' the SQL literal.
      If Session("AllowReadUpdateDeleteAll_Proj") = False And UCase(Session("gs_UserID")) <> "SUPERVISOR" Then
        strSQL = strSQL + " AND EmployeeID=" + "'" + Replace(CStr(Session("gs_UserID")), "'", "''") + "'"
      End If

      strSQL = strSQL & "  ORDER BY ID;"
      pvTable = gf_GetDataTable(Session("CnGlobal"), strSQL, 1, 100, Session("MaximumRecords"), True)
      Session("ProjPhaseData") = pvTable
      pvTable.Dispose()

    Catch ex As Exception

    Finally
    End Try

  End Sub
  ''' <summary>
  ''' Fills a DataTable through a new adapter opened from Session("gs_ConnectString") instead of the
  ''' shared connection. Any error makes it return Nothing.
  ''' </summary>
  Private Function fp_GetDataTable(ByVal SQL As String) As DataTable
    Dim oleda As New OleDbDataAdapter(SQL, CStr(Session("gs_ConnectString")))
    Dim olead As New DataTable

    Try
      oleda.Fill(olead)
      Return olead
    Catch ex As Exception
      Return Nothing
    Finally
      oleda.Dispose()
      olead.Dispose()
    End Try
  End Function
  ''' <summary>
  ''' Binds the payment-term and currency drop-downs, each using its single column as both value and
  ''' text, and puts a blank row first in each. If the terms query throws, the currency binding is
  ''' skipped too, because both share one Try.
  ''' </summary>
  Private Sub fp_TermCurrencyCombo()
    Dim strName As String = String.Empty
    Dim pvTable As System.Data.DataTable = Nothing
    Dim row As DataRow = Nothing
    Try
      strName = "SELECT Name FROM TermsTable;"
      ddProjectTerm.DataValueField = "Name"
      ddProjectTerm.DataTextField = "Name"
      pvTable = gf_GetDataTable(Session("CnGlobal"), strName, 1, 10, Session("MaximumRecords"), True)
      row = pvTable.NewRow
      row.Item(0) = ""
      pvTable.Rows.InsertAt(row, 0)
      ddProjectTerm.DataSource = pvTable
      ddProjectTerm.DataBind()

      strName = "SELECT Country FROM CurrencyMultiplier;"
      ddProjectCurrency.DataValueField = "Country"
      ddProjectCurrency.DataTextField = "Country"

      pvTable = gf_GetDataTable(Session("CnGlobal"), strName, 1, 10, Session("MaximumRecords"), True)
      row = pvTable.NewRow
      row.Item(0) = ""
      pvTable.Rows.InsertAt(row, 0)
      ddProjectCurrency.DataSource = pvTable

      ddProjectCurrency.DataBind()

      pvTable.Dispose()
      pvTable = Nothing
      row = Nothing
      Exit Sub
    Catch ex As Exception
      If pvTable IsNot Nothing Then
        pvTable.Dispose()
      End If
      pvTable = Nothing
      row = Nothing
    Finally
      strName = Nothing
    End Try
  End Sub

  ''' <summary>
  ''' Fills five drop-downs from active rows (status null or 'Active'). Each gets an empty item
  ''' appended after binding, so its blank choice comes last, unlike the session tables where the
  ''' blank comes first. Separate Try blocks keep one failed query from stopping the rest.
  ''' </summary>
  Private Sub fp_PopulateCombos()
    Dim strSQL As String = ""

    Try
      If UCase(Session("gs_DataProvider")) = "SQL" Then
        strSQL = "SELECT FSID, FSID + ' || ' + coalesce(FSName,'')  as myText "
      Else
        strSQL = "SELECT FSID, FSID & " & Chr(34) & " || " & Chr(34) & " " & " & FSName   as myText "
      End If
      strSQL = strSQL & " FROM FeeSchedule WHERE (status IS NULL OR status = 'Active') ORDER BY FSID;"
      FsDropDown2.DataSource = fp_GetDataTable(strSQL)
      FsDropDown2.DataValueField = "FSID"
      FsDropDown2.DataTextField = "myText"
      FsDropDown2.DataBind()
      FsDropDown2.Items.Add("")
    Catch ex As Exception
    End Try
    Try
      ' Reuses the fee-schedule query still held in strSQL, so this block depends on running right
      ' after the one above.
      DueFsDropDown2.DataSource = fp_GetDataTable(strSQL)
      DueFsDropDown2.DataValueField = "FSID"
      DueFsDropDown2.DataTextField = "myText"
      DueFsDropDown2.DataBind()
      DueFsDropDown2.Items.Add("")
    Catch ex As Exception
    End Try
    Try
      ' fee sched exp combo
      If UCase(Session("gs_DataProvider")) = "SQL" Then
        strSQL = "SELECT FSExpID, FSExpID + ' || ' + coalesce(FSName,'')  as myText "
      Else
        strSQL = "SELECT FSExpID, FSExpID & " & Chr(34) & " || " & Chr(34) & " " & " & FSName   as myText "
      End If
      strSQL = strSQL & " FROM FeeScheduleExp WHERE (status IS NULL OR status = 'Active') ORDER BY FSExpID;"
      cmbFSExp2.DataSource = fp_GetDataTable(strSQL)
      cmbFSExp2.DataValueField = "FSExpID"
      cmbFSExp2.DataTextField = "myText"
      cmbFSExp2.DataBind()
      cmbFSExp2.Items.Add("")
    Catch ex As Exception
    End Try
    Try
      If UCase(Session("gs_DataProvider")) = "SQL" Then
        strSQL = "SELECT BudgetID, BudgetID + ' || ' + coalesce(BudgetGroupDesc,'')  as myText "
      Else
        strSQL = "SELECT BudgetID, BudgetID & " & Chr(34) & " || " & Chr(34) & " " & " & BudgetGroupDesc   as myText "
      End If
      ' IsEstimate = 0 leaves estimate budgets out of the list.
      strSQL = strSQL & " FROM Budget WHERE IsEstimate = 0 AND (status IS NULL OR status = 'Active') ORDER BY BudgetID;"
      cmbBudget.DataSource = fp_GetDataTable(strSQL)
      cmbBudget.DataValueField = "BudgetID"
      cmbBudget.DataTextField = "myText"
      cmbBudget.DataBind()
      cmbBudget.Items.Add("")
    Catch ex As Exception
    End Try
    Try
      If UCase(Session("gs_DataProvider")) = "SQL" Then
        strSQL = "SELECT CliConID, CliConID + ' || ' + coalesce(CliConLName,'') + ' || ' + coalesce(CliConFName,'') as myText "
      Else
        strSQL = "SELECT CliConID, CliConID & " & Chr(34) & " || " & Chr(34) & " " & " & CliConLName & " & Chr(34) & " || " & Chr(34) & " " & " &  CliConFName as myText "
      End If
      ' Contacts are limited to the client in Session("pClientID"), with quotes doubled. A missing
      ' session value becomes an empty string under CStr, which matches no rows.
      strSQL = strSQL & " FROM ClientContact WHERE ClientID = '" & Replace(CStr(Session("pClientID")), "'", "''") & "' ORDER BY CliConID;"

      cmbContact2.DataSource = fp_GetDataTable(strSQL)
      cmbContact2.DataValueField = "CliConID"
      cmbContact2.DataTextField = "myText"
      cmbContact2.DataBind()
      cmbContact2.Items.Add("")


    Catch ex As Exception

    End Try
  End Sub

  Private Sub fp_MacSettings()

  End Sub
  Protected Sub lnkUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    fp_Update()
  End Sub
  ''' <summary>
  ''' Reads the screen-6 security string for UID and sets AllowAddNew_ClientProjScreen from its
  ''' fourth flag. Flags alternate with separators, so after the outer characters are stripped only
  ''' even positions are read. For example, '|1|1|1|0|' becomes '1|1|1|0', giving flags 1,1,1,0, and
  ''' flag 3 = 0 denies adding. With security on, any error also denies, including a string of more
  ''' than 16 flags that overruns the array.
  ''' </summary>
  Private Sub fp_GetClientSecurity(ByVal UID As String)
    Dim sAccessString As String
    Dim bytAccessArray(15) As Byte
    Dim iCtr, iStep As Short

    Try
      ' This defaults to allowed. It stays allowed when security is off.
      Session("AllowAddNew_ClientProjScreen") = True

      If Session("gb_SecurityOn") = True Then
        sAccessString = gf_GetSecuritySettings(6, UID, Session("cnGlobal"), True)
        If Left(sAccessString, 1) = "|" Then
          sAccessString = Mid(sAccessString, 2, sAccessString.Length - 2)
        End If
        ' Loop thru String array and set Access array.
        For iCtr = 0 To Len(Trim(sAccessString)) - 1 Step 2
          bytAccessArray(iStep) = "1"
          bytAccessArray(iStep) = sAccessString.Substring(iCtr, 1)
          iStep += 1
        Next

        If bytAccessArray(3) = 0 Then Session("AllowAddNew_ClientProjScreen") = False
      Else
        'Keep everything as True if security is not turned on.
      End If
    Catch ex As Exception
      If Session("gb_SecurityOn") = True Then Session("AllowAddNew_ClientProjScreen") = False
    Finally
    End Try
  End Sub
  Protected Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
    fp_SaveRecord()
  End Sub
  Protected Sub lnkUpdate_Click1(ByVal sender As Object, ByVal e As System.EventArgs)
    fp_Update()
  End Sub
  Protected Sub txtClientAjax_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtClientAjax.TextChanged

  End Sub
#End Region



  ''' <summary>
  ''' After fp_Update runs, both cmdUpdate and lnkUpdate are rendered disabled.
  ''' </summary>
  Protected Sub lnkUpdate_Click2(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
    fp_Update()
    cmdUpdate.Enabled = False
    lnkUpdate.Enabled = False
  End Sub
  ''' <summary>
  ''' When auto-numbering of project codes is on, reads the user's last stored project ID setting,
  ''' asks gf_AutoIncrement for the next code and puts it in txtCode.
  ''' </summary>
  Private Sub Chk_Auto_Inc()
    ' This code is used for auto increment of the Project codes
    Dim lstr_Increment_Code As String


    If Session("chk_Auto_Inc_Proj_Code") = True Then
      gs_LastProjectID = gf_GetSettings(Session("cnGlobal"), "MODULE_LAST_PROJECTID", "", False, Session("gs_UserID").ToUpper)
      lstr_Increment_Code = gf_AutoIncrement(Session, gs_LastProjectID, "LAST_PROJECTID", False, "PROJ")
      If lstr_Increment_Code <> "" Then
        Me.txtCode.Focus()
        ' Braces are stripped before use, so {P0042} becomes P0042.
        lstr_Increment_Code = Replace(Replace(lstr_Increment_Code, "{", "", 1, -1, CompareMethod.Binary), "}", "", 1, -1, CompareMethod.Binary)
        Session("IncrProjectCode") = lstr_Increment_Code
        ' Session keeps the full code, but the text box gets at most 54 characters, so a
        ' 60-character code shows only its first 54.
        If lstr_Increment_Code.Length > 54 Then
          txtCode.Text = lstr_Increment_Code.Substring(0, 54)
        Else
          Me.txtCode.Text = lstr_Increment_Code
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' The print image button and Linkbutton1 open the same Project Account Summary report with
  ''' identical arguments.
  ''' </summary>
  Protected Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPrint.Click
    gp_OpenReport("Project Account Summary", Session, Page, True, False)
  End Sub

  Protected Sub Linkbutton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Linkbutton1.Click
    gp_OpenReport("Project Account Summary", Session, Page, True, False)
  End Sub
End Class
