' A pop-up page that adds a new client. On first load it builds a list of employees for the
' manager field, keeps it in session, and wires client-side help, close and autocomplete handlers.
' Saving through cmdOk or lnkOk runs fp_SaveCliRecord. That method validates the ID, rejects
' duplicates, inserts the Client row and then a ClientGroupDetail row that links it to group
' 'ALL'. A script is then registered that closes the window and asks the opener to refresh. The
' steps share the session connection cnGlobal and the session values gs_DataProvider and
' gs_UserID.
#Region "    M O D U L E   D E C L A R A T I O N S   "

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.Security

#End Region

Partial Class ProjectAddNewClient
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


    Protected Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdOk.Click
        fp_SaveCliRecord()
        txtCliID.Focus()
        ' RegisterClientScriptBlock skips a second block with the same type and key. So if
        ' fp_SaveCliRecord already registered "MyWin" to reopen the form after a failed check,
        ' this close script is ignored and the form comes back.
        Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
    End Sub
    Protected Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click
        Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
    End Sub

    Private Function ff_IsDuplicateClientID(ByVal NewClientID As String) As Boolean
        '*************************************
        'PURPOSE: CHECK IF CLIENT ID IS UNIQUE
        'PARMA  : NewCLientID - NEW CLIENTID
        'RETURN : TRUE  - IF DUPLICATE
        '         FALSE - IF UNIQUE
        '***************************************
        Dim SQL As String
        Dim cmd As OleDb.OleDbCommand

        'CHECK NEWCLIENTID IS UNIQUE
        SQL = "SELECT Count(*) FROM Client WHERE ClientID=?"
        ' The command runs on the connection held in session, which ExecuteScalar needs already
        ' open.
        cmd = New OleDb.OleDbCommand(SQL, Session("cnGlobal"))
        cmd.Parameters.AddWithValue("@ClientID", Trim(NewClientID))
        Try
            ' The count is the number of existing clients with this trimmed ID, so 1 or more means
            ' the ID is taken and the alert is queued.
            If cmd.ExecuteScalar > 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "Alert Message", "<script language=Javascript> alert('You have entered a duplicate Client ID. Client ID must be a unique value.'); </script>")
                Return True
            Else
                Return False
            End If
        Catch ex As Exception

        Finally
            cmd.Dispose()
        End Try
    End Function

    Public Sub fp_PopulateCombos()
        '*************************************************************
        'PURPOSE: POPULATE and assign fiters to COMBO BOXES
        'RETURNS: N/A
        '*************************************************************
        Dim SQL As String
        If UCase(Session("gs_DataProvider")) = "SQL" Then
            ' SQL Server joins with + and uses coalesce so a null name part does not null the
            ' whole label. This gives labels such as "E01 || Smith || John ||  || Manager". This
            ' branch also leaves out subcontractor rows.
            SQL = "SELECT EmployeeID, EmployeeID + ' || ' + coalesce(EmpLName,'') + ' || '  + coalesce(EmpFName,'') + ' || ' + coalesce(EmpMI,'') + ' || ' +  coalesce(EmpTitle,'') as ID FROM Employee WHERE (IsSub = 0  OR IsSub Is NULL)  AND (Status = 'Active' OR Status Is NULL ) "
        Else
            ' For other providers the & operator is used, and no IsSub filter is applied.
            SQL = "SELECT EmployeeID, EmployeeID & "" || "" & EmpLName & "" || ""  & EmpFName & "" || "" & EmpMI & "" || "" &  EmpTitle as ID FROM Employee WHERE (Status = 'Active' OR Status Is NULL ) "
        End If
        ' Unless the user has the all-projects permission or is SUPERVISOR, the list is cut to the
        ' user's own EmployeeID. Apostrophes are doubled so the ID stays inside the quotes.
        If Session("AllowReadUpdateDeleteAll_Proj") = False And UCase(Session("gs_UserID")) <> "SUPERVISOR" Then
            SQL += " AND EmployeeID='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "'"
        End If
        Dim l_Filters As String
        ' Extra employee filters come from the user's EMP_FILTERS setting and are pasted in as an
        ' IN list.
        l_Filters = GlobalProcedures.gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "EMP_FILTERS", "", True, UCase(Session("gs_UserID")))
        If l_Filters <> "" Then
            SQL = SQL & "AND EmployeeID IN(" & l_Filters & ") "
        End If
        SQL = SQL & " ORDER BY EmployeeID;"
        Dim dt As DataTable

        dt = Me.fp_GetDataTable(SQL)
        ' An empty first row gives the list a blank choice; only column 0 (EmployeeID) is set on
        ' it.
        Dim strBlankRow As DataRow = dt.NewRow
        strBlankRow(0) = ""
        dt.Rows.InsertAt(strBlankRow, 0)
        ' The table is handed on through session under this key rather than bound to a control
        ' here.
        Session("AddClientManagerData") = dt
        dt.Dispose()
        strBlankRow = Nothing
    End Sub

    ''' <summary>
    ''' A new adapter is built from the connection string instead of cnGlobal; Fill opens and closes
    ''' that connection itself. Nothing is returned if the query fails.
    ''' </summary>
    Private Function fp_GetDataTable(ByVal SQL As String) As DataTable
        Dim dAdapt As OleDbDataAdapter
        Dim dtTable As DataTable

        'create an instance of a DataAdapter and DataTable
        dAdapt = New OleDbDataAdapter(SQL, CStr(Session("gs_ConnectString")))
        dtTable = New DataTable

        Try
            dAdapt.Fill(dtTable)
            Return dtTable
        Catch ex As Exception
            Return Nothing
        Finally
            dAdapt.Dispose()
            dtTable.Dispose()
        End Try
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The session must carry the ID stored at login; otherwise a message is written and
        ' Response.End stops all further processing of the request.
        If Session("ID") <> Session.SessionID Then
            Page.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' Combos, focus, attributes and widths are set only on the first request, not on
        ' postbacks.
        If Not Page.IsPostBack() Then
            fp_PopulateCombos()
            txtCliID.Focus()
            txtCliID.Text = ""
            Call fp_ControlAttributes()
            Call fp_MacSettings()
        End If

    End Sub

    Private Sub fp_SaveCliRecord()

        ' *********************************************************************************
        '   Description:  Saves a the client's information to the database
        ' *********************************************************************************
        Try
            Dim SQL As String
            Dim cmd As OleDb.OleDbCommand

            Dim strFields As String = String.Empty
            Dim strValues As String = String.Empty

            ' A blank ID or a lone apostrophe is rejected. The alert is queued and a script
            ' reopens the form, which wins over the caller's close script because both use the key
            ' "MyWin".
            If Trim(txtCliID.Text) = "" Or txtCliID.Text = "'" Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "Alert Message", "<script language=Javascript> alert('Client ID is required field.Please enter Client ID.'); </script>")
                Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "MyWin", "<script language=Javascript>var Nwnd= window.open('../Project/ProjectAddNewClient.aspx','ProjectAddNewClient','status=0,top=300,left=200,toolbar=0,height=200,scrollbars=0,resizable=0, width=358');Nwnd.focus();</script>")
                Exit Sub
            End If
            ' On a duplicate both text boxes are cleared and the form is reopened the same way.
            If ff_IsDuplicateClientID(txtCliID.Text) Then
                txtCliID.Text = ""
                txtCliCom.Text = ""
                Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "MyWin", "<script language=Javascript>var Nwnd= window.open('../Project/ProjectAddNewClient.aspx','ProjectAddNewClient','status=0,top=300,left=200,toolbar=0,height=200,scrollbars=0,resizable=0, width=358');Nwnd.focus();</script>")
                Exit Sub
            End If

            SQL = "INSERT INTO Client("

            ' Jet needs # around date literals; other providers get quoted strings. ClientSince is
            ' today's local date, while LastUpdated is built from the current time converted to
            ' UTC.
            If UCase(Session("gs_DataProvider")) = "JET" Then
                strFields = strFields + "ClientSince,"
                strValues = strValues + "#" & Date.Today & "#,"
                strFields = strFields + "LastUpdated,"
                strValues = strValues + "#" & MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now)) & "#,"
            Else
                strFields = strFields + "ClientSince,"
                strValues = strValues + "'" & Date.Today & "',"
                strFields = strFields + "LastUpdated,"
                strValues = strValues + "'" & MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now)) & "',"
            End If

            ' OleDb binds ? markers by position, not by name. The three AddWithValue calls below
            ' must stay in the order ClientID, ClientCompany, EmployeeID to match these fields.
            strFields = strFields + "ClientID,"
            strValues = strValues + "?,"

            strFields = strFields + "ClientCompany,"
            strValues = strValues + "?,"

            strFields = strFields + "EmployeeID,"
            strValues = strValues + "?,"

            ' The tax and invoice flags start at 0, and every new client starts with Status
            ' 'Active'.
            strFields = strFields + "MainExpenseTax,"
            strValues = strValues + CStr(0) & ","

            strFields = strFields + "MainServiceTax,"
            strValues = strValues + CStr(0) & ","

            strFields = strFields + "Joint_Invoice,"
            strValues = strValues & "" & CStr(0) & ","

            strFields = strFields + "Email_Invoice,"
            strValues = strValues & "" & CStr(0) & ","

            strFields = strFields + "Status"
            strValues = strValues + "'Active'"


            'CREATE INSERT STRING
            SQL = SQL + strFields & ") VALUES(" & strValues & ");"

            'Create a COMMAND object and execute against the CONNECTION 
            cmd = New OleDb.OleDbCommand(SQL, Session("cnGlobal"))
            ' The manager value is stored exactly as typed in txtMangr, unlike the trimmed ID used
            ' in the duplicate check.
            cmd.Parameters.AddWithValue("@ClientID", txtCliID.Text)
            cmd.Parameters.AddWithValue("@ClientCompany", txtCliCom.Text)
            cmd.Parameters.AddWithValue("@EmployeeID", txtMangr.Text)
            cmd.ExecuteNonQuery()

            'INSERT RECORD TO CLIENTGROPDETAIL TABLE
            Dim l_MySql As String = String.Empty
            ' Each group detail row gets a fresh GUID as its key and puts the new client in group
            ' 'ALL'.
            l_MySql = "INSERT INTO ClientGroupDetail(CGDetailID, ClientID, CGID) VALUES('" & System.Guid.NewGuid.ToString & "' , ?,'ALL');"
            Dim l_MyCommand As New OleDb.OleDbCommand(l_MySql, Session("cnGlobal"))
            l_MyCommand.Parameters.AddWithValue("@ClientID", txtCliID.Text)
            l_MyCommand.ExecuteNonQuery()
            l_MyCommand.Dispose()

            ' After both inserts the inputs are cleared and the employee list in session is
            ' rebuilt.
            txtCliID.Text = ""
            txtCliCom.Text = ""

            fp_PopulateCombos()
        Catch ex As Exception
            ' Any failure in validation, either insert or the rebuild ends here with one generic
            ' alert.
            Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "Alert Message", "<script language=Javascript> alert('Error! Ocurred while saving data.' ); </script>")
        End Try

    End Sub

    Protected Sub lnkOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkOk.Click
        '*************************************************************
        'PURPOSE: Save data, reload form
        'RETURNS: N/A
        '*************************************************************

        Call fp_SaveCliRecord()
        ' Same flow as cmdOk_Click: the close script is kept only when the save did not already
        ' register "MyWin".
        txtCliID.Focus()
        Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
    End Sub
    Private Sub fp_ControlAttributes()
        ' Both help controls open the client help page in a new window without a postback.
        cmdHelp.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../Webihelp/master_information/client.htm');Nwnd.focus();")
        lnkHelp.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../Webihelp/master_information/client.htm');Nwnd.focus();")
        ' The cancel controls close the window in the browser. Their server handlers register the
        ' same close-and-refresh script if a postback still happens.
        cmdCancel.Attributes.Add("onclick", "javascript:window.close()")
        lnkCancel.Attributes.Add("onclick", "javascript:window.close()")

    End Sub

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        ''set listname js for the multilist control
        lnklistClient.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&reqtextbxName=txtMangr&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        ' Typing text that contains '[' clears the box; otherwise GetItems looks up matches for
        ' autocomplete.
        txtMangr.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")
        txtMangr.Attributes.Add("autocomplete", "off")
        ' On blur the match list is hidden. It uses '||' as the separator, the same one used in
        ' the employee labels built in fp_PopulateCombos.
        txtMangr.Attributes.Add("onblur", "javascript:gf_HideListBox('lstMatch',this,'Client.aspx','||')")
    End Sub

    ''' <summary>
    ''' All three inputs get the same fixed width.
    ''' </summary>
    Private Sub fp_MacSettings()
        txtCliID.Style.Add("width", "205px")
        txtCliCom.Style.Add("width", "205px")
        txtMangr.Style.Add("width", "205px")
    End Sub

    Protected Sub lnkCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
    End Sub

End Class
