Imports System.Text.RegularExpressions

''' <summary>The invoice review page behind the licence check, on testdata-invreview.sql.</summary>
<Collection("site")>
Public Class InvReviewTests
    ''' <summary>
    ''' The fixture is shared across the "site" collection. Each test starts its own browser from
    ''' it.
    ''' </summary>
    Private ReadOnly site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        Me.site = site
    End Sub

    Private Function Open(Optional ByVal user As String = "ADMIN") As Browser
        Dim b As Browser = site.NewBrowser()
        ' The user decides which saved filters and column settings the page opens with.
        b.Get("TestSession.aspx?user=" & user & "&go=Billing/InvReview.aspx")
        Return b
    End Function

    Private Shared Function Post(ByVal b As Browser, ByVal ParamArray fields() As String) As String
        ' Unlike BudgetTests.Send, nothing is read from the page. Only the given pairs are posted,
        ' so any box not named goes as unticked or empty. The pairs are name, value; an odd count
        ' runs past the array, and a repeated name keeps its last value.
        Dim form As New Dictionary(Of String, String)
        For i As Integer = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Return b.Post(form)
    End Function

    ''' <summary>The invoice numbers in the grid, in their order.</summary>
    Private Shared Function Listed(ByVal html As String) As List(Of String)
        ' The grid's invoice-number boxes are read and decoded, so a draft number comes back with
        ' its angle brackets, as "<IR5>".
        Return Regex.Matches(html, "value=""([^""]*)"" name=""gridIR\$ctl\d+\$txtInvoiceNo""").Cast(Of Match)().Select(Function(m) Net.WebUtility.HtmlDecode(m.Groups(1).Value)).ToList()
    End Function

    ''' <summary>The post-back target of the grid link with the given text.</summary>
    Private Shared Function GridLink(ByVal html As String, ByVal text As String) As String
        ' The link text must match exactly. "" comes back when no grid link has that text.
        Return Regex.Match(html, "__doPostBack\(&#39;(gridIR\$ctl\d+\$ctl\d+)&#39;,&#39;&#39;\)"">" & Regex.Escape(text) & "</a>").Groups(1).Value
    End Function

    ''' <summary>Lists just the given invoice and selects it.</summary>
    Private Function SelectInvoice(ByVal inv As String, Optional ByVal user As String = "ADMIN") As Browser
        Dim b As Browser = Open(user)
        ' Filters on the one invoice number and asserts that only that invoice is listed.
        Assert.Equal({inv}, Listed(Post(b, "chkInv", "on", "lbInvNo", inv, "__EVENTTARGET", "lnkRefresh")))
        ' ctl03$ctl00 is the first row's select link, which the filter leaves as the only row. The
        ' selected-row class proves the selection took.
        Assert.Contains("class=""GridSelectedItem""", Post(b, "__EVENTTARGET", "gridIR$ctl03$ctl00"))
        Return b
    End Function

    <Fact>
    Public Sub OpenListsNumberedInvoices()
        Dim html As String = Open().Html
        Assert.Contains("Test Company", html)
        Assert.NotEmpty(Listed(html))
        ' A leading "<" marks a draft number. None is listed on open.
        Assert.DoesNotContain(Listed(html), Function(n) n.StartsWith("<"))
    End Sub

    <Fact>
    Public Sub EachFilterNarrowsTheList()
        Dim b As Browser = Open()
        Dim check = Sub(shown As String, hidden As String, fields() As String)
                        ' Each filter is posted alone, with 50 rows a page so the shown invoice is
                        ' not pushed to a later page. Because Post sends only these fields, no
                        ' earlier filter is carried over.
                        Dim inv As List(Of String) = Listed(Post(b, fields.Concat({"ddRows", "50", "__EVENTTARGET", "lnkRefresh"}).ToArray()))
                        Assert.Contains(shown, inv)
                        Assert.DoesNotContain(hidden, inv)
                    End Sub
        check("IR904", "IR900", {"chkUnprinted", "on"})
        check("IR900", "IR904", {"chkPrinted", "on"})
        check("IR902", "IR904", {"chkPM", "on", "txtPM", "IRPM"})
        check("IR904", "IR902", {"chkProj", "on", "txtProj", "IR-P2"})
        check("IR902", "IR904", {"chkClient", "on", "txtClient", "IRC1"})
        check("IR902", "IR904", {"chkPG", "on", "lbPG", "IRPG1;. Downtown"})
        check("IR904", "IR902", {"chkCG", "on", "lbCG", "IRCG1;. Harbour clients"})
        check("IR904", "IR902", {"chkDated", "on", "ddFromDay", "1", "ddFromMonth", "1", "ddFromYear", "2025", "ddToDay", "31", "ddToMonth", "12", "ddToYear", "2025"})
        ' The last two filters split IR904 from IR905 in opposite directions.
        check("IR904", "IR905", {"chkISO", "on"})
        check("IR905", "IR904", {"chkISC", "on"})
        ' Several numbers are given in one list, separated by a comma.
        Assert.Equal({"IR904", "IR901"}, Listed(Post(b, "chkInv", "on", "lbInvNo", "IR901,IR904", "__EVENTTARGET", "lnkRefresh")))
        ' The draft box posts back under its own name. Drafts then show, and posted invoices such
        ' as IR902 do not.
        Dim drafts As List(Of String) = Listed(Post(b, "chkDraftInv", "on", "__EVENTTARGET", "chkDraftInv"))
        Assert.Contains("<IR5>", drafts)
        Assert.DoesNotContain("IR902", drafts)
    End Sub

    <Fact>
    Public Sub PagesAndSorts()
        Dim b As Browser = Open()
        Dim page1 As List(Of String) = Listed(b.Html)
        Dim page2 As List(Of String) = Listed(Post(b, "__EVENTTARGET", GridLink(b.Html, "2")))
        ' The first page holds five invoices, and page 2 shares none of them.
        Assert.Equal(5, page1.Count)
        Assert.NotEmpty(page2)
        Assert.Empty(page1.Intersect(page2))
        ' The Inv# header sorts the list. The order must match a case-insensitive ascending sort.
        Dim up As List(Of String) = Listed(Post(b, "__EVENTTARGET", GridLink(b.Html, "Inv#")))
        Assert.Equal(up.OrderBy(Function(n) n, StringComparer.InvariantCultureIgnoreCase), up)
    End Sub

    <Fact>
    Public Sub SelectedInvoicePrintsThroughTheReportViewer()
        Dim b As Browser = SelectInvoice("IR902")
        Assert.Contains("window.open('/Reports/Report_View.aspx'", Post(b, "__EVENTTARGET", "lnkPrint"))
    End Sub

    <Fact>
    Public Sub ManualInvoicePrintsOnTheManualTemplate()
        Dim b As Browser = SelectInvoice("IR906")
        Post(b, "__EVENTTARGET", "lnkPrint")
        ' The report viewer shows the path of the template it will use.
        Assert.Contains("Reports(SQL)\Manual Invoices\Manual Invoice(sql).rpc</div>", b.Get("Reports/Report_View.aspx"))
    End Sub

    <Fact>
    Public Sub RecurringInvoicePrintsOnTheRecurringTemplate()
        ' An empty template file is written under the site root, so the recurring template's path
        ' exists for the page.
        IO.Directory.CreateDirectory(IO.Path.Combine(site.Root, "Reports(SQL)"))
        IO.File.WriteAllText(IO.Path.Combine(site.Root, "Reports(SQL)", "Recurring Inv.rpc"), "")
        Dim b As Browser = SelectInvoice("IR907")
        Post(b, "__EVENTTARGET", "lnkPrint")
        Assert.Contains("Reports(SQL)\Recurring Inv.rpc</div>", b.Get("Reports/Report_View.aspx"))
    End Sub

    ''' <summary>A joint invoice's rows are all marked; a blank joint flag reads as not joint.</summary>
    <Fact>
    Public Sub PostMarksJointInvoicePrinted()
        ' Each pair is an invoice and its expected flags: IR901 has two rows, and IR908 has one
        ' with a blank joint flag.
        For Each invoice As String() In {({"IR901", "B|B"}), ({"IR908", "B"})}
            Dim b As Browser = SelectInvoice(invoice(0))
            Assert.Contains("Selected Invoice(s) were successfully Posted!", Post(b, "__EVENTTARGET", "lnkMarkPrinted"))
            ' Every row of the invoice must carry the B flag, joined with "|".
            Assert.Equal(invoice(1), site.Query("SELECT string_agg(TransactionInvSendBillFlag, '|') FROM TransactionTable WHERE TransactionInvNum = '" & invoice(0) & "'"))
        Next
    End Sub

    <Fact>
    Public Sub ProcessingDraftGivesItTheNextInvoiceNumber()
        Dim counter As String = site.Query("SELECT LastInvNum FROM Miscellaneous")
        ' The counter is stored in braces. For example, "{1000}" trims to 1000, so the next number
        ' is 1001.
        Dim nextNum As Integer = CInt(counter.Trim("{"c, "}"c)) + 1
        ' Each call uses a fresh browser. Every post repeats chkDraftInv because Post carries no
        ' ticked box over, and without it the draft would drop out of the list.
        Dim process = Function() As String
                          Dim b As Browser = Open()
                          Post(b, "chkDraftInv", "on", "__EVENTTARGET", "chkDraftInv")
                          Assert.Equal({"<IR6>"}, Listed(Post(b, "chkDraftInv", "on", "chkInv", "on", "lbInvNo", "<IR6>", "__EVENTTARGET", "lnkRefresh")))
                          Post(b, "chkDraftInv", "on", "__EVENTTARGET", "gridIR$ctl03$ctl00")
                          Return Post(b, "chkDraftInv", "on", "__EVENTTARGET", "lnkMarkPrinted")
                      End Function
        Dim draft As String = "SELECT TransactionInvNum || '|' || IsDraft FROM TransactionTable WHERE TransactionID = 'f7000000-0000-0000-0000-000000000009'"
        ' A counter that is not a number gives no next number, and the draft keeps its own.
        site.Query("UPDATE Miscellaneous SET LastInvNum = '{A1}'")
        ' Finally puts the real counter back even if the assertion fails, so later tests still get
        ' a number.
        Try
            Assert.Contains("Error! The next invoice number could not be made", process())
        Finally
            site.Query("UPDATE Miscellaneous SET LastInvNum = '" & counter & "'")
        End Try
        ' The failed attempt left the draft with its own number and still a draft, -1.
        Assert.Equal("<IR6>|-1", site.Query(draft))
        Assert.DoesNotContain("<IR6>", Listed(process()))
        ' The success gives the draft the next number, and it stops being a draft.
        Assert.Equal(nextNum & "|0", site.Query(draft))
    End Sub

    <Fact>
    Public Sub ReverseReleasesTimeExpensesAndScheduleAndMovesTheCounterOnTheLastInvoice()
        Dim b As Browser = SelectInvoice("1000")
        Assert.Contains("Selected Invoice(s) were Reversed Successfully!", Post(b, "__EVENTTARGET", "lnkReverse"))
        ' Reversing removes every transaction row of the invoice.
        Assert.Equal("0", site.Query("SELECT COUNT(*) FROM TransactionTable WHERE TransactionInvNum = '1000'"))
        ' Both time entries and the expense must read N with their transaction link cleared. That
        ' makes three N values.
        Assert.Equal("N|N|N", site.Query("SELECT string_agg(TEBillStatus, '|') FROM (SELECT TEBillStatus FROM TimeEntry WHERE TEID IN ('f7000000-0000-0000-0000-000000000101', 'f7000000-0000-0000-0000-000000000102') AND TransactionID IS NULL UNION ALL SELECT ELBilled FROM ExpenseLog WHERE ELID = 'f7000000-0000-0000-0000-000000000103' AND TransactionID IS NULL) t"))
        Assert.Equal("0", site.Query("SELECT COUNT(*) FROM BillingScheduleDetail WHERE TransactionID = 'f7000000-0000-0000-0000-000000000001'"))
        ' The counter reads {1001} after this invoice is reversed.
        Assert.Equal("{1001}", site.Query("SELECT LastInvNum FROM Miscellaneous"))
    End Sub

    <Fact>
    Public Sub PaidInvoiceIsNotReversed()
        Dim b As Browser = SelectInvoice("IR900")
        Assert.Contains("can not be reversed until you delete the payments associated with this invoice", Post(b, "__EVENTTARGET", "lnkReverse"))
        ' Both rows of the paid invoice remain.
        Assert.Equal("2", site.Query("SELECT COUNT(*) FROM TransactionTable WHERE TransactionInvNum = 'IR900'"))
    End Sub

    <Fact>
    Public Sub InvoiceNumberChanges()
        Dim b As Browser = SelectInvoice("IR903")
        ' The new number is typed into the first row's box, the one selected, and posted with the
        ' update link.
        Dim html As String = Post(b, "gridIR$ctl03$txtInvoiceNo", "IR903A", "__EVENTTARGET", "lnkUpdateInvNo")
        Assert.Contains("Invoice number was changed successfully!", html)
        Assert.Equal({"IR903A"}, Listed(html))
        Assert.Equal("1", site.Query("SELECT COUNT(*) FROM TransactionTable WHERE TransactionInvNum = 'IR903A'"))
    End Sub

    <Fact>
    Public Sub PrintedOrTakenNumberIsNotChanged()
        Dim b As Browser = SelectInvoice("IR900")
        ' A printed invoice's number is refused.
        Assert.Contains("You can not change invoice number on a printed invoice.", Post(b, "gridIR$ctl03$txtInvoiceNo", "IR950", "__EVENTTARGET", "lnkUpdateInvNo"))
        b = SelectInvoice("IR904")
        ' A number that another invoice already has is refused.
        Assert.Contains("you are trying to assign is already in use", Post(b, "gridIR$ctl03$txtInvoiceNo", "IR905", "__EVENTTARGET", "lnkUpdateInvNo"))
        ' Both rows keep their numbers.
        Assert.Equal("IR900|IR904", site.Query("SELECT string_agg(TransactionInvNum, '|' ORDER BY TransactionInvNum) FROM TransactionTable WHERE TransactionID IN ('f7000000-0000-0000-0000-000000000002', 'f7000000-0000-0000-0000-000000000007')"))
    End Sub

    ' IR900: 500 billed, 200 paid; 60 days after the invoice date at 1.5: 300 x 60 x 1.5 / 3000 = 9.
    <Fact>
    Public Sub LateFeeIsComputedOnTheBalanceAndSaved()
        Dim b As Browser = SelectInvoice("IR900")
        ' The fee is computed up to 2 April 2026 and saved.
        Dim html As String = Post(b, "ddLFDay", "2", "ddLFMonth", "4", "ddLFYear", "2026", "chkLateFee", "on", "__EVENTTARGET", "lnkCalLateFee")
        Assert.Contains("<td>$500.00</td><td>$200.00</td><td>$300.00</td><td>$9.00</td>", html)
        ' The amount and the date are both saved on the invoice's row.
        Assert.Equal("9.00|2026-04-02 00:00:00", site.Query("SELECT LateFeeAmt || '|' || LateFeeDate FROM TransactionTable WHERE TransactionID = 'f7000000-0000-0000-0000-000000000002'"))
    End Sub

    ' IR901 (joint, 500): 120 days at 1.5 gives 30, saved on the row of the project it is listed under.
    <Fact>
    Public Sub JointInvoiceGetsALateFee()
        Dim b As Browser = SelectInvoice("IR901")
        ' The fee is computed up to 29 June 2026.
        Post(b, "ddLFDay", "29", "ddLFMonth", "6", "ddLFYear", "2026", "chkLateFee", "on", "__EVENTTARGET", "lnkCalLateFee")
        Assert.Equal("30.00", site.Query("SELECT LateFeeAmt FROM TransactionTable WHERE TransactionID = 'f7000000-0000-0000-0000-000000000004'"))
    End Sub

    <Fact>
    Public Sub SavedProjectFilterStillListsInvoicesOnOpen()
        ' IRPM opens with a saved project filter, and the list still shows invoices.
        Assert.NotEmpty(Listed(Open("IRPM").Html))
    End Sub

    <Fact>
    Public Sub ColumnsShowAndHide()
        Dim b As Browser = Open()
        ' Ticking the two boxes adds their columns. MST stays hidden because its box was not
        ' posted.
        Dim html As String = Post(b, "chkamount", "on", "chkduedate", "on", "__EVENTTARGET", "lnkok")
        Assert.Contains(">Amount</a>", html)
        Assert.Contains(">Due Date</a>", html)
        Assert.DoesNotContain(">MST</a>", html)
        ' Clear all hides the Amount column again.
        Assert.DoesNotContain(">Amount</a>", Post(b, "__EVENTTARGET", "lnkClearall"))
    End Sub

    <Fact>
    Public Sub CloseSavesTheFiltersAndLeaves()
        Dim b As Browser = Open("IRCLOSE")
        ' Close stores the filters and answers with the script call.
        Assert.Contains("LogoutNavigator();", Post(b, "chkPrinted", "on", "__EVENTTARGET", "lnkClose"))
        ' The 22nd comma-separated setting reads -1 once Printed was ticked at Close.
        Assert.Equal("-1", site.Query("SELECT split_part(SettingValue, ',', 22) FROM WebSettings WHERE EmployeeID = 'IRCLOSE' AND SettingName = 'IR_DisplaySettings'"))
    End Sub
End Class
