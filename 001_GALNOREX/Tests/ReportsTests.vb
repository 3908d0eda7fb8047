Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>The reports navigator and the report viewer.</summary>
<Collection("site")>
Public Class ReportsTests
    ''' <summary>
    ''' The fixture is shared by every class in the "site" collection, so the files and database
    ''' rows one test leaves behind are seen by the tests that run after it.
    ''' </summary>
    Private ReadOnly site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        ' xUnit builds a new instance for each test, so these files are rewritten before every
        ' test. WriteAllText overwrites any copy already there.
        Me.site = site
        ' A firm's own invoice template (the template choice takes it when the file is there).
        Directory.CreateDirectory(Path.Combine(site.Root, "Reports(SQL)"))
        ' The template files are written empty. The tests below only check which path the viewer
        ' shows and how the file name reaches the export link.
        File.WriteAllText(Path.Combine(site.Root, "Reports(SQL)", "Custom Inv.rpc"), "")
        File.WriteAllText(Path.Combine(site.Root, "Reports(SQL)", "O'Neil Inv.rpc"), "")
        ' HandOver goes through this page. Its Inherits names the test class, so the test assembly
        ' copied into the site's bin folder must contain ReportHandOver.
        File.WriteAllText(Path.Combine(site.Root, "ReportHandOver.aspx"), "<%@ Page Language=""C#"" AutoEventWireup=""false"" Inherits=""GALNOREX.Tests.ReportHandOver"" %><form runat=""server""></form>")
    End Sub

    ''' <summary>Signs in behind the licence check, clicks a navigator link and opens the viewer the page opens.</summary>
    Private Function OpenFromNavigator(ByVal link As String) As Browser
        Dim b As Browser = site.NewBrowser()
        ' TestSession fills the session and redirects, so b.Html is now the navigator page and
        ' Post can take that page's hidden fields.
        b.Get("TestSession.aspx?go=Reportstab.aspx")
        ' The click's answer only carries the script that opens the viewer. The viewer is then
        ' fetched directly with the same cookies, so it sees the session that the click prepared.
        Assert.Contains("window.open('/Reports/Report_View.aspx'", b.Post(New Dictionary(Of String, String) From {{"__EVENTTARGET", link}}))
        b.Get("Reports/Report_View.aspx")
        Return b
    End Function

    Private Function HandOver(ByVal query As String) As Browser
        Dim b As Browser = site.NewBrowser()
        ' The whole handover query is escaped into the single go value, so its & and = survive the
        ' first request. For example, "report=IR&IR_InvNum=R10-INV1" becomes
        ' go=ReportHandOver.aspx%3Freport%3DIR%26IR_InvNum%3DR10-INV1. ReportHandOver then copies
        ' every key except report into Session.
        b.Get("TestSession.aspx?go=ReportHandOver.aspx%3F" & Uri.EscapeDataString(query))
        ' After the redirects, b.Html is the handover page's own answer, which must open the
        ' viewer.
        Assert.Contains("window.open('/Reports/Report_View.aspx'", b.Html)
        b.Get("Reports/Report_View.aspx")
        Return b
    End Function

    <Fact>
    Public Sub GroupLinkShowsTheGroupsReports()
        Dim html As String = OpenFromNavigator("LinkProject").Html
        Assert.Contains("Report: ", html)
        Assert.Contains("<td>Project Master File (List)</td>", html)
        Assert.Contains("<td>Project Expense Records</td>", html)
        Assert.DoesNotContain("<td>Client Master File(List)</td>", html)
    End Sub

    <Fact>
    Public Sub NamedReportShowsItsRows()
        Dim html As String = OpenFromNavigator("Linkbutton50").Html
        Assert.Contains("Reports(SQL)\Project Master File (List)(sql).rpt", html)
        ' Page 1 holds the first rows of the Project table (every area's projects), in the order of their IDs.
        Dim firstRows As String() = site.Query("SELECT ProjectID FROM Project ORDER BY ProjectID LIMIT 20").Split(ChrW(10))
        ' Both the values and their order are compared. HtmlDecode undoes the page's encoding of
        ' each first cell before the comparison.
        Assert.Equal(firstRows, Regex.Matches(html, "<tr><td>([^<]*)</td>").Cast(Of Match)().Select(Function(m) WebUtility.HtmlDecode(m.Groups(1).Value)))
        Assert.Contains("Page 1 of ", html)
    End Sub

    <Fact>
    Public Sub PagingMovesThroughThePages()
        Dim b As Browser = OpenFromNavigator("Linkbutton50")
        ' The division is floating-point, so 45 projects would give 45 / 20 = 2.25, and Ceiling
        ' makes that 3 pages.
        Dim last As Integer = CInt(Math.Ceiling(CInt(site.Query("SELECT COUNT(*) FROM Project")) / 20))
        Assert.Contains("Page 2 of " & last, b.Post(New Dictionary(Of String, String) From {{"__EVENTTARGET", "lnknext"}}))
        ' Another user's one-page report does not disable this report's next link on its page 1.
        HandOver("report=Project Master File (Details)&ProjectID=R10-P03")
        Assert.Contains("Page 1 of " & last, b.Post(New Dictionary(Of String, String) From {{"__EVENTTARGET", "PreviousPageLink"}}))
        Assert.DoesNotContain("<a id=""lnknext"" class=""aspNetDisabled"">", b.Html)
        Assert.Contains("<a id=""lnkfirst"" class=""aspNetDisabled"">", b.Html)
        ' LastPageLink2 jumps straight to the last page, and only there is the next link rendered
        ' disabled.
        Assert.Contains("Page " & last & " of " & last, b.Post(New Dictionary(Of String, String) From {{"__EVENTTARGET", "LastPageLink2"}}))
        Assert.Contains("<a id=""lnknext"" class=""aspNetDisabled"">", b.Html)
    End Sub

    <Fact>
    Public Sub ExportWritesTheFileThePageOpens()
        Dim b As Browser = OpenFromNavigator("Linkbutton50")
        For Each format As String In {"PDF", "XLS", "DOC"}
            ' The format is picked through cmbExportType in the same postback as the export click.
            b.Post(New Dictionary(Of String, String) From {{"__EVENTTARGET", "lnkExport"}, {"cmbExportType", format}})
            ' The expected extension is the format in lower case (XLS gives .xls). The folder
            ' under ReportExports may be any single path part.
            Dim m As Match = Regex.Match(b.Html, "window.open\('\.\./(ReportExports/[^/]+/Project Master File \(List\)\(sql\)\." & format.ToLower() & ")'")
            Assert.True(m.Success, format)
            ' Group 1 drops the leading ../, so the exported file is fetched relative to the site
            ' root.
            Dim exported As String = b.Get(m.Groups(1).Value)
            Assert.Contains("R10-P25", exported)
            If format = "PDF" Then Assert.StartsWith("%PDF", exported)
            ' Reloading the viewer makes the next Post carry the viewer's form rather than the
            ' exported file.
            b.Get("Reports/Report_View.aspx")
        Next
        ' A quote in the report's file name stays inside the script's string.
        b = HandOver("report=IR&AllowtoPrintPrevInvs_IR=True&IR_InvNum=R10-INV1&IR_IsManualInv=False&IR_ContractType=Fixed&IR_IsJointInv=False&IR_ProjectInvoiceType=Custom&IR_ProjectInvoiceFile=O'Neil Inv.rpc")
        Assert.Matches("window.open\('\.\./ReportExports/[^/]+/O\\u0027Neil Inv\.pdf'", b.Post(New Dictionary(Of String, String) From {{"__EVENTTARGET", "lnkExport"}, {"cmbExportType", "PDF"}}))
    End Sub

    <Fact>
    Public Sub PrintFromAPageShowsItsRecord()
        ' Decoding lets the quotes in the selection formula be compared as plain text.
        Dim html As String = WebUtility.HtmlDecode(HandOver("report=Project Master File (Details)&ProjectID=R10-P03").Html)
        Assert.Contains("Selection: {Project.ProjectID} = 'R10-P03'", html)
        Assert.Contains("<td>R10-P03</td>", html)
        Assert.DoesNotContain("<td>R10-P04</td>", html)
    End Sub

    ''' <summary>
    ''' Each row pairs the invoice's fields with the template path that must be shown. A Recurring
    ''' invoice whose custom file was never written (Mine.rpc) falls back to the fixed template. A
    ''' custom file written in New is used as it is. A joint invoice takes the joint template even
    ''' when it is Hourly.
    ''' </summary>
    <Theory>
    <InlineData("IR_ContractType=Hourly&IR_IsJointInv=False&IR_ProjectInvoiceType=", "Reports(SQL)\Hourly Invoices\Hourly Invoice(sql).rpc")>
    <InlineData("IR_ContractType=Recurring&IR_IsJointInv=False&IR_ProjectInvoiceType=Custom&IR_ProjectInvoiceFile=Mine.rpc", "Reports(SQL)\Fixed Invoices\Fixed Invoice(sql).rpc")>
    <InlineData("IR_ContractType=Fixed&IR_IsJointInv=False&IR_ProjectInvoiceType=Custom&IR_ProjectInvoiceFile=Custom Inv.rpc", "Reports(SQL)\Custom Inv.rpc")>
    <InlineData("IR_ContractType=Hourly&IR_IsJointInv=True&IR_ProjectInvoiceType=", "Reports(SQL)\Joint Invoices\Joint Invoice(sql).rpc")>
    Public Sub InvoicePrintingChoosesTheTemplate(ByVal invoice As String, ByVal template As String)
        Dim html As String = HandOver("report=IR&AllowtoPrintPrevInvs_IR=True&IR_InvNum=R10-INV1&IR_IsManualInv=False&" & invoice).Html
        ' The closing tag after the path shows that the path is the whole text shown, not a prefix
        ' of it.
        Assert.Contains(template & "</div>", html)
        Assert.Contains("<td>R10-P01</td>", html)
        Assert.Contains("<td>R10-P02</td>", html)
        Assert.DoesNotContain("<td>R10-P03</td>", html)
    End Sub

    <Fact>
    Public Sub InvoicePrintingIsRefusedWithoutTheRight()
        Dim b As Browser = HandOver("report=IR&AllowtoPrintPrevInvs_IR=False&IR_InvNum=R10-INV1&IR_ContractType=Hourly")
        ' Url comes from the last response after redirects, so a refused print is seen by where
        ' the browser ends up.
        Assert.Equal("Reports/default.aspx", b.Url)
        Assert.DoesNotContain("R10-P01", b.Html)
    End Sub

    <Fact>
    Public Sub NavigatorReportIsRefusedWithoutTheGroupsRight()
        ' ReportHandOver turns "True" and "False" into Booleans, which override the security flag
        ' and the group right that TestSession set.
        Dim html As String = HandOver("report=Project Master File (List)&gb_SecurityOn=True&giProjectReports=False").Html
        Assert.Contains("You are not Authorized to view this Report", html)
        Assert.DoesNotContain("R10-P01", html)
    End Sub
End Class
