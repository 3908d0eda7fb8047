' Exports the loaded Crystal report to a PDF, Excel or Word file on disk and opens it in a popup
' window, chooses which report template file the page should load from session values, and drives
' custom first/previous/next/last page links for the viewer. For an export, lnkExport_Click passes
' the selected format to fp_ExportReport, which takes a file name from Session("s_FileName"),
' loads the report through InitCrystalViewer, writes the file under Session("Path") and registers
' a script that opens it. ff_SetReportFile stores the chosen template path in
' Session("Report_Name"), using CheckFileExists, AppendSQLToFile and GetCorrectPath to resolve
' custom invoice files. For paging, GetLastPageNumber must run first so that
' ControlEnablePageNavigationLinks can compare the current page against the stored last page.
' Errors become an HTML block from gf_BuildHTMLErrMsg, shown either in Label1 or written straight
' to the response.
Option Explicit On
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports System
Imports System.IO
Imports System.Web
Imports System.Security.Principal

Partial Public Class Report_View
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Kept in the page's ViewState, so each viewer has its own value. It is set only by
    ''' GetLastPageNumber.
    ''' </summary>
    Private Property LastPageNumber As Integer
        Get
            ' A missing ViewState entry is Nothing, and CInt(Nothing) is 0, so before
            ' GetLastPageNumber succeeds the last page reads as 0.
            Return CInt(ViewState("LastPageNumber"))
        End Get
        Set(ByVal value As Integer)
            ViewState("LastPageNumber") = value
        End Set
    End Property


    ''' <summary>
    ''' exportFormat must be "PDF", "XLS" or "DOC" to get an extension and a format type; any other
    ''' value adds no extension and leaves ExportFormatType as the report already had it.
    ''' </summary>
    Private Sub fp_ExportReport(ByVal exportFormat As String)
        '------------------------- 
        'Variable to hold report name to be exported 
        '------------------------- 
        Dim lsExportReportName As String = String.Empty

        lsExportReportName = CStr(Session("s_FileName"))

        ' Drops the last four characters, meant to be a dot plus a three-letter extension; for
        ' example "C:\R\Fixed Invoice.rpc" becomes "C:\R\Fixed Invoice".
        lsExportReportName = Session("s_FileName").Substring(0, Len(Session("s_FileName")) - 4)
        '-------------------------
        'Search for the last \ as we want to derive a report name
        'without extension '.rpc' , next code takes only name of file and attaches specific extension by export file type. 
        '-------------------------
        Dim siPos As Integer = InStrRev(lsExportReportName, "\")

        ' InStrRev is 1-based and Substring is 0-based, so Substring(siPos) starts just after the
        ' last backslash: in "C:\R\Fixed Invoice" the position is 5 and the result is "Fixed
        ' Invoice". With no backslash InStrRev gives 0 and the whole name is kept.
        lsExportReportName = lsExportReportName.Substring(siPos)


        'Assigns proper Extension to the file
        Select Case exportFormat
            Case "PDF"                                                 '---- ReportDocument.ExportFormatType.PortableDocFormat
                lsExportReportName += ".pdf"

            Case "XLS"                                                 '---- ReportDocument.ExportFormatType.Excel
                lsExportReportName += ".xls"

            Case "DOC"                                                 '---- ReportDocument.ExportFormatType.WordForWindows
                lsExportReportName += ".doc"
        End Select
        '----------------------
        'Fills Report Object before we actually try to export to any format

        Dim llIsReportLoaded As Boolean = InitCrystalViewer()

        ' Nothing is exported unless InitCrystalViewer reports that crReportDocument was filled.
        If llIsReportLoaded = False Then Exit Sub

        Dim loDiskOptions As New DiskFileDestinationOptions

        ' The destination folder is created on demand; if that fails the error page is written and
        ' Response.End stops the request, so the export code below never runs.
        Try
            If Directory.Exists(CStr(Session("Path"))) = False Then
                Directory.CreateDirectory(CStr(Session("Path")))
            End If
        Catch e As Exception
            Dim lsErrMsg As String = "Report export request was denied by your server.<BR>"
            lsErrMsg += "It seems ReportExports folder is not given proper permissions on your web server.<BR>"
            lsErrMsg += "Please contact VelroVio administrator and refer to installation guide section - ReportExports Folder Permission.<BR>"
            Response.Write(gf_BuildHTMLErrMsg(lsErrMsg))
            Response.End()
        End Try

        ' The exported file overwrites any earlier export of the same report and format in this
        ' folder, because the name depends only on the report name and extension.
        Dim lsDestinationPath As String = CStr(Session("Path") & "\" & lsExportReportName)


        loDiskOptions.DiskFileName = lsDestinationPath
        Try

            With crReportDocument
                ' The disk options must be attached and the destination type set to DiskFile
                ' before Export, or the engine has no file to write to.
                crReportDocument.ExportOptions.DestinationOptions = loDiskOptions
                Select Case exportFormat

                    Case "PDF"                                                 '---- ReportDocument.ExportFormatType.PortableDocFormat
                        .ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat

                    Case "XLS"                                                 '---- ReportDocument.ExportFormatType.Excel
                        .ExportOptions.ExportFormatType = ExportFormatType.Excel

                    Case "DOC"                                                 '---- ReportDocument.ExportFormatType.WordForWindows
                        .ExportOptions.ExportFormatType = ExportFormatType.WordForWindows

                End Select
                .ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                .Export()
            End With
            ' Builds the relative URL the popup will open: the ReportExports folder, then the
            ' session ID, then the file name with its new extension.
            lsExportReportName = "../ReportExports/" & Session.SessionID & "/" & lsExportReportName
            MaintainScrollPositionOnPostBack = False
            ' JavaScriptStringEncode escapes the URL so it stays inside the single-quoted
            ' window.open argument; the block is registered under the key "ExpWinScript", so only
            ' one such script is added per response.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Report_View), "ExpWinScript", "<script language=Javascript> var ExpWnd=window.open('" & HttpUtility.JavaScriptStringEncode(lsExportReportName) & "','Export','status=0,top=20,left=70,toolbar=0,height=700,scrollbars=1,resizable=1, width=760');ExpWnd.focus()</script>")
        Catch ex As Exception
            ' The exception text is HTML-encoded here because gf_BuildHTMLErrMsg places its
            ' argument into the markup unchanged.
            Label1.Text = gf_BuildHTMLErrMsg(HttpUtility.HtmlEncode(ex.Message))
        Finally
        End Try


    End Sub
    Private Sub lnkExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkExport.Click
        ' Call Report Export function
        fp_ExportReport(cmbExportType.SelectedValue)
    End Sub

    ''' <summary>
    ''' Returns False only when the page was not opened from invoice review and no bill project is
    ''' in session; every invoice-review path returns True with Session("Report_Name") set, though a
    ''' custom file may fall back to a default template.
    ''' </summary>
    Private Function ff_SetReportFile() As Boolean
        ' The joint flag is checked before the manual flag, so an invoice marked as both is
        ' treated as JOINT; with neither flag the contract type already in session is kept.
        If Session("CalledFrom") = "Billing\InvReview.aspx" Then
            If Session("IR_IsJointInv") = True Then
                Session("IR_ContractType") = "JOINT"
            ElseIf Session("IR_IsManualInv") = True Then
                Session("IR_ContractType") = "MANUAL"
            End If


            ' UCase makes the provider match case-insensitive; "SQL" selects templates under
            ' Reports(SQL) with "(sql)" file names, and any other value, including an empty one,
            ' selects the plain Reports folder.
            Select Case UCase(Session("gs_DataProvider"))
                Case "SQL"
                    If (Session("IR_ContractType") = "Hourly" Or Session("IR_ContractType") = "Hourly Not to Exceed") Then

                        If Session("IR_ProjectInvoiceType") = "Custom" Then
                            ' CheckFileExists can return error text instead of a path; File.Exists
                            ' then fails on it and the default hourly template is used.
                            Session("Report_Name") = CheckFileExists(Request.PhysicalApplicationPath & "\Reports(SQL)\" & Session("IR_ProjectInvoiceFile"))
                            If (File.Exists(CStr(Session("Report_Name"))) = False) Then
                                Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports(SQL)\Hourly Invoices\Hourly Invoice(sql).rpc"
                            End If

                        Else
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports(SQL)\Hourly Invoices\Hourly Invoice(sql).rpc"
                        End If

                    ElseIf (Session("IR_ContractType") = "Fixed" Or Session("IR_ContractType") = "Recurring" Or Session("IR_ContractType") = "Recurring With Cap" Or Session("IR_ContractType") = "Recurring + Expense") Then


                        If Session("IR_ProjectInvoiceType") = "Custom" Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports(SQL)\" & Session("IR_ProjectInvoiceFile")
                            If File.Exists(CStr(Session("Report_Name"))) = False Then
                                Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports(SQL)\Fixed Invoices\Fixed Invoice(sql).rpc"
                            End If

                        Else
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports(SQL)\Fixed Invoices\Fixed Invoice(sql).rpc"
                        End If

                    ElseIf Session("IR_ContractType") = "JOINT" Then

                        If Session("IR_ProjectInvoiceType") = "Custom" Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports(SQL)\" & Session("IR_ProjectInvoiceFile")
                            If (File.Exists(CStr(Session("Report_Name"))) = False) Then
                                Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports(SQL)\Joint Invoices\Joint Invoice(sql).rpc"
                            End If

                        Else
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports(SQL)\Joint Invoices\Joint Invoice(sql).rpc"
                        End If


                    ElseIf Session("IR_ContractType") = "MANUAL" Then

                        If Session("IR_ProjectInvoiceType") = "Custom" Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports(SQL)\" & Session("IR_ProjectInvoiceFile")
                            If (File.Exists(CStr(Session("Report_Name"))) = False) Then
                                Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports(SQL)\Manual Invoices\Manual Invoice(sql).rpc"
                            End If

                        Else
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports(SQL)\Manual Invoices\Manual Invoice(sql).rpc"
                        End If
                    Else

                        ' Contract types not listed above use the manual invoice templates.
                        If Session("IR_ProjectInvoiceType") = "Custom" Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports(SQL)\" & Session("IR_ProjectInvoiceFile")
                            If (File.Exists(CStr(Session("Report_Name"))) = False) Then
                                Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports(SQL)\Manual Invoices\Manual Invoice(sql).rpc"
                            End If

                        Else
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports(SQL)\Manual Invoices\Manual Invoice(sql).rpc"
                        End If
                    End If


                Case Else
                    If (Session("IR_ContractType") = "Hourly" Or Session("IR_ContractType") = "Hourly Not to Exceed") Then

                        If Session("IR_ProjectInvoiceType") = "Custom" Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports\" & Session("IR_ProjectInvoiceFile")
                            If (File.Exists(CStr(Session("Report_Name"))) = False) Then
                                Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports\Hourly Invoices\Hourly Invoice.rpc"
                            End If

                        Else
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports\Hourly Invoices\Hourly Invoice.rpc"
                        End If

                    ElseIf (Session("IR_ContractType") = "Fixed" Or Session("IR_ContractType") = "Recurring" Or Session("IR_ContractType") = "Recurring With Cap" Or Session("IR_ContractType") = "Recurring + Expense") Then


                        If Session("IR_ProjectInvoiceType") = "Custom" Then
                            ' As in the SQL hourly branch, a custom file is resolved through
                            ' CheckFileExists, which may find it in a Reports subfolder before the
                            ' fixed-invoice default is used.
                            Session("Report_Name") = CheckFileExists(Request.PhysicalApplicationPath & "\Reports\" & Session("IR_ProjectInvoiceFile"))
                            If (File.Exists(CStr(Session("Report_Name"))) = False) Then
                                Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports\Fixed Invoices\Fixed Invoice.rpc"
                            End If

                        Else
                            ' This branch has no File.Exists fallback, so Session("Report_Name")
                            ' holds whatever CheckFileExists returns, which may be a path found in
                            ' a subfolder or a not-found message.
                            Session("Report_Name") = CheckFileExists(Request.PhysicalApplicationPath & "\Reports\Fixed Invoice.rpc")
                        End If

                    ElseIf Session("IR_ContractType") = "JOINT" Then

                        If Session("IR_ProjectInvoiceType") = "Custom" Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports\" & Session("IR_ProjectInvoiceFile")
                            If (File.Exists(CStr(Session("Report_Name"))) = False) Then
                                Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports\Joint Invoices\Joint Invoice.rpc"
                            End If

                        Else
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports\Joint Invoices\Joint Invoice.rpc"
                        End If


                    ElseIf Session("IR_ContractType") = "MANUAL" Then

                        If Session("IR_ProjectInvoiceType") = "Custom" Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports\" & Session("IR_ProjectInvoiceFile")
                            If (File.Exists(CStr(Session("Report_Name"))) = False) Then
                                Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports\Manual Invoices\Manual Invoice.rpc"
                            End If

                        Else
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports\Manual Invoices\Manual Invoice.rpc"
                        End If
                    Else

                        If Session("IR_ProjectInvoiceType") = "Custom" Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports\" & Session("IR_ProjectInvoiceFile")
                            If (File.Exists(CStr(Session("Report_Name"))) = False) Then
                                Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports\Manual Invoices\Manual Invoice.rpc"
                            End If

                        Else
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports\Manual Invoices\Manual Invoice.rpc"
                        End If
                    End If

            End Select

        Else
            ' Appending "" turns a missing session value into an empty string, so Trim does not
            ' fail on Nothing.
            If (Session("BR_TEDProjectID") & "").Trim() = "" Then
                Label1.Text = "Please select a Bill before printing"
                ' Hiding the viewer and returning False tells the caller not to load a report.
                CrystalReportViewer1.Visible = False
                Return False
            End If

            Select Case UCase(Session("gs_DataProvider"))
                Case "SQL"
                    Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports(SQL)\Billing\Bill Review Details(sql).rpl"
                Case Else
                    Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports\Billing\Bill Review Details.rpl"
            End Select
        End If
        Return True
    End Function
    ''' <summary>
    ''' Linear search of the loaded report's formula fields for an exact name match; it stops at the
    ''' first hit and returns False for a report without that formula. crReportDocument must already
    ''' be loaded.
    ''' </summary>
    Private Function ChkFieldinReport(ByVal FormulaName As String) As Boolean
        Dim lsFormulaName As String = String.Empty
        Dim FormulaField As FormulaFieldDefinition
        Dim llIsFieldinReport As Boolean

        Dim FormulaFldsCollection As FormulaFieldDefinitions

        FormulaFldsCollection = crReportDocument.DataDefinition.FormulaFields

        For Each FormulaField In FormulaFldsCollection
            lsFormulaName = FormulaField.Name
            If lsFormulaName = FormulaName Then
                llIsFieldinReport = True

                Exit For

            End If

        Next
        If llIsFieldinReport = True Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' All four links are enabled first, so if reading ViewInfo throws, the empty Catch leaves
    ''' every link usable instead of half-updated.
    ''' </summary>
    Private Sub ControlEnablePageNavigationLinks()
        Try
            PreviousPageLink.Enabled = True
            lnkfirst.Enabled = True
            lnknext.Enabled = True
            LastPageLink2.Enabled = True

            ' On page 1, first and previous are disabled.
            If CDbl(CrystalReportViewer1.ViewInfo.PageNumber.ToString) = 1 Then
                PreviousPageLink.Enabled = False
                lnkfirst.Enabled = False
            Else
                PreviousPageLink.Enabled = True
                lnkfirst.Enabled = True
            End If

            ' Next and last are disabled when the current page equals LastPageNumber; if
            ' LastPageNumber was never stored it is 0 and never matches a real page, so both stay
            ' enabled.
            If CDbl(CrystalReportViewer1.ViewInfo.PageNumber.ToString) = LastPageNumber Then
                lnknext.Enabled = False
                LastPageLink2.Enabled = False
            Else
                lnknext.Enabled = True
                LastPageLink2.Enabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The viewer has no direct page count here, so the method jumps to the last page, reads its
    ''' number into ViewState, and returns to page 1; the viewer is always left on the first page
    ''' when no error occurs. Any exception is swallowed and the previous value stays.
    ''' </summary>
    Private Sub GetLastPageNumber()
        Try

            CrystalReportViewer1.ShowLastPage()
            LastPageNumber = CrystalReportViewer1.ViewInfo.LastPageNumber

            CrystalReportViewer1.ShowFirstPage()


        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Looks only one level down: each immediate subfolder of RootDir is tried in the order
    ''' GetDirectories returns, and the first existing match wins. Returns "" when RootDir is
    ''' missing or no subfolder holds the file.
    ''' </summary>
    Private Function GetCorrectPath(ByVal RootDir As String, ByVal FileName As String) As String

        Dim strFilePath As String = ""
        If Directory.Exists(RootDir) Then
            Dim blnFileExists As Boolean = False

            For Each DirPath As String In System.IO.Directory.GetDirectories(RootDir)
                ' FileName is expected to begin with a backslash; GetDirectories returns folders
                ' without a trailing one, so "...\Reports\Fixed Invoices" & "\X.rpc" forms a full
                ' path.
                strFilePath = DirPath & FileName
                blnFileExists = System.IO.File.Exists(strFilePath)
                If blnFileExists = True Then
                    Exit For
                End If
            Next

            If blnFileExists Then
                Return strFilePath
            Else
                Return String.Empty
            End If
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Returns either an existing path or, when the file cannot be found, a multi-line message
    ''' starting with " VelroVio could not locate"; callers tell these apart only by testing the
    ''' result with File.Exists.
    ''' </summary>
    Private Function CheckFileExists(ByVal pReportFileWithPath As String) As String

        ' Compared without UCase, unlike ff_SetReportFile, so the "(SQL)" suffix is added only
        ' when the session value is exactly "SQL".
        If Session("gs_DataProvider") = "SQL" Then
            pReportFileWithPath = AppendSQLToFile(pReportFileWithPath)
        End If

        ' AppendSQLToFile returns "" for empty input or a path it cannot parse, so this also
        ' covers those failures.
        If pReportFileWithPath = "" Then Return ""

        If System.IO.File.Exists(pReportFileWithPath) Then
            Return pReportFileWithPath
        Else
            Dim strCorrectPath As String = ""
            If Session("gs_DataProvider") = "SQL" Then
                ' LastIndexOf keeps the leading backslash, so "...\Custom\X(SQL).rpc" is searched
                ' for as "\X(SQL).rpc" in each subfolder of Reports(SQL).
                strCorrectPath = GetCorrectPath(Request.PhysicalApplicationPath & "\Reports(SQL)\", pReportFileWithPath.Substring(pReportFileWithPath.LastIndexOf("\")))
            Else
                strCorrectPath = GetCorrectPath(Request.PhysicalApplicationPath & "\Reports\", pReportFileWithPath.Substring(pReportFileWithPath.LastIndexOf("\")))
            End If

            If strCorrectPath <> "" Then
                pReportFileWithPath = strCorrectPath
            Else
                Dim ErrMsg As String = " VelroVio could not locate the following file" & Chr(10) & Chr(10) & pReportFileWithPath & Chr(10) & Chr(10)
                ErrMsg = ErrMsg & " Please make sure the Project or Global settings are pointing" & Chr(10)
                ErrMsg = ErrMsg & " to the correct file." & Chr(10) & Chr(10)
                Return ErrMsg
            End If
        End If

        Return pReportFileWithPath
    End Function

    ''' <summary>
    ''' Inserts "(SQL)" before the extension unless the base name already ends with it: "C:\R\Fixed
    ''' Invoice.rpc" becomes "C:\R\Fixed Invoice(SQL).rpc". EndsWith is case-sensitive here, so
    ''' "Hourly Invoice(sql).rpc" becomes "Hourly Invoice(sql)(SQL).rpc".
    ''' </summary>
    Private Function AppendSQLToFile(ByVal pReportFileWithPath As String) As String
        If pReportFileWithPath = "" Then Return ""

        Try

            Dim myPath As String
            If System.IO.Path.GetFileNameWithoutExtension(pReportFileWithPath).EndsWith("(SQL)") = False Then
                myPath = System.IO.Path.GetDirectoryName(pReportFileWithPath) & "\" & System.IO.Path.GetFileNameWithoutExtension(pReportFileWithPath) & "(SQL)" & System.IO.Path.GetExtension(pReportFileWithPath)
            Else
                myPath = pReportFileWithPath
            End If

            Return myPath
        Catch ex As Exception
            ' Path methods throw on malformed paths; the empty result makes CheckFileExists return
            ' "" as well.
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Builds a self-contained HTML block with its own inline styles, so it can be written directly
    ''' to the response or placed in a label.
    ''' </summary>
    Public Function gf_BuildHTMLErrMsg(ByVal pErrMessage As String) As String

        Dim sbHTMLHolder As New System.Text.StringBuilder

        sbHTMLHolder.Append("<style type=""text/css"">")
        sbHTMLHolder.Append("<!--")

        sbHTMLHolder.Append(".basix {")
        sbHTMLHolder.Append("font-family: Verdana, Arial, Helvetica, sans-serif;")
        sbHTMLHolder.Append("font-size: 12px;")
        sbHTMLHolder.Append("}")

        sbHTMLHolder.Append(".header1 {")
        sbHTMLHolder.Append("font-family: Verdana, Arial, Helvetica, sans-serif;")
        sbHTMLHolder.Append("font-size: 12px;")
        sbHTMLHolder.Append("font-weight: bold;")
        sbHTMLHolder.Append("color: #000099;")
        sbHTMLHolder.Append("}")

        sbHTMLHolder.Append(".tlbbkground1 {")
        sbHTMLHolder.Append("background-color: #000099;")
        sbHTMLHolder.Append("}")
        sbHTMLHolder.Append("-->")
        sbHTMLHolder.Append("</style>")

        sbHTMLHolder.Append("<table width=""85%"" border=""0"" align=""center"" cellpadding=""5"" cellspacing=""1"" class=""tlbbkground1"">")

        sbHTMLHolder.Append("<tr bgcolor=""#eeeeee"">")
        sbHTMLHolder.Append("<td colspan=""2"" class=""header1"">Page Error</td>")
        sbHTMLHolder.Append("</tr>")

        sbHTMLHolder.Append("<tr>")
        sbHTMLHolder.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>IP Address</td>")
        ' Request-derived values are HTML-encoded before being placed in the table.
        sbHTMLHolder.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & HttpUtility.HtmlEncode(Request.ServerVariables("REMOTE_ADDR")) & "</td>")
        sbHTMLHolder.Append("</tr>")

        sbHTMLHolder.Append("<tr>")
        sbHTMLHolder.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>User Agent</td>")
        sbHTMLHolder.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & HttpUtility.HtmlEncode(Request.ServerVariables("HTTP_USER_AGENT")) & "</td>")
        sbHTMLHolder.Append("</tr>")

        sbHTMLHolder.Append("<tr>")
        sbHTMLHolder.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>Page</td>")
        sbHTMLHolder.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & HttpUtility.HtmlEncode(Request.Url.AbsoluteUri) & "</td>")
        sbHTMLHolder.Append("</tr>")

        sbHTMLHolder.Append("<tr>")
        sbHTMLHolder.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>Time</td>")
        ' DateTime.Now is the server's local time, and the " EST" label is appended whatever the
        ' server's time zone is.
        sbHTMLHolder.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & System.DateTime.Now & " EST</td>")
        sbHTMLHolder.Append("</tr>")

        sbHTMLHolder.Append("<tr>")
        sbHTMLHolder.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>Details</td>")
        ' pErrMessage is inserted without encoding so callers can pass markup such as <BR>; any
        ' text that must not be read as markup has to be encoded by the caller, as fp_ExportReport
        ' does for exception messages.
        sbHTMLHolder.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & pErrMessage & "</td>")
        sbHTMLHolder.Append("</tr>")

        sbHTMLHolder.Append("</table>")

        Return sbHTMLHolder.ToString()

    End Function

End Class
