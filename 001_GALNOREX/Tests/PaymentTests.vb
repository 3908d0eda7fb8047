Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>The payment page, on the test data of testdata-payments.sql.</summary>
<Collection("site")>
Public Class PaymentTests
    Private ReadOnly site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        Me.site = site
    End Sub

    ' A client's invoices with what is left of each (drafts left out), and by invoice number.
    <Fact>
    Public Sub LoadsTheInvoicesOfAClientAndOfAnInvoiceNumber()
        ' Open loads client PAYC1's invoices. Each row's cells are number, date, amount, paid and
        ' left, so P1002 is 500 with 200 paid and 300 left.
        Dim b As Browser = Open("PAYC1")
        Assert.Matches("<td>P1001</td><td>1/15/2026</td><td>1000</td><td>0</td><td>1000</td>", b.Html)
        Assert.Matches("<td>P1002</td><td>2/15/2026</td><td>500</td><td>200</td><td>300</td>", b.Html)
        Assert.DoesNotContain("P1003", b.Html)
        ' The balance box is the sum of what is left: 1000 from P1001 plus 300 from P1002 gives
        ' 1300, and draft P1003 adds nothing.
        Assert.Equal("1300", Box(b, "txtBalance"))
        ' The first post switches the view to invoice numbers and empties the box, and the second
        ' enters the number, so the grid ends up holding only P1002.
        b.Post(Form(b, "ddViewBy", "Invoice", "txtInv_ClientID", ""))
        b.Post(Form(b, "txtInv_ClientID", "P1002"))
        Assert.Contains("<td>P1002</td>", b.Html)
        Assert.DoesNotContain("<td>P1001</td>", b.Html)
    End Sub

    ' Picking an earlier payment fills the form with it.
    <Fact>
    Public Sub SelectingAPreviousPaymentShowsIt()
        Dim b As Browser = Open("PAYC1")
        b.Post(Form(b, "__EVENTTARGET", "gridPreviousPayments$ctl03$ctl00"))
        Assert.Equal("b1000000-0000-0000-0000-000000000001", Box(b, "txtPreviousPayment"))
        Assert.Equal("200", Box(b, "txtAmount"))
        Assert.Equal("CHK-7", Box(b, "txtReference"))
        Assert.Contains("<option selected=""selected"" value=""Check"">", b.Html)
    End Sub

    ' 1000 paid, 600 applied to the invoice, the unused 400 kept as the client's retainer.
    <Fact>
    Public Sub PaymentReducesTheInvoiceAndKeepsTheRestAsRetainer()
        Dim b As Browser = Open("PAYC2")
        ' btnSave is an image button, so its click is sent as btnSave.x and btnSave.y. The form
        ' says 1000 was paid with 400 of it left over (txtrem), and ticks the first invoice row of
        ' grdApplyPayments with 600 applied.
        b.Post(Form(b, "ddPayMethod", "Check", "txtAmount", "1000", "txtrem", "400", "grdApplyPayments$ctl03$chkSelInv", "on",
                    "grdApplyPayments$ctl03$txtAmntApp", "600", "btnSave.x", "1", "btnSave.y", "1"))
        ' Both messages go under the key "Alert Message"; the first registered is the one shown.
        Assert.Contains("alert('Payment recorded successfully.')", b.Html)
        ' P2001 was 600 with nothing paid; after the save its row reads paid 600, left 0.
        Assert.Matches("<td>P2001</td><td>1/20/2026</td><td>600</td><td>600</td><td>0</td>", b.Html)
        Assert.Equal("400", Box(b, "txtClientRetainerAvailable"))
        ' The applied part is stored as a payment flagged PayRetainer 0 with method Check saved as
        ' 2. The leftover becomes a separate PayRetainer -1 payment whose transaction row carries
        ' the project "{CLIENT RETAINER}".
        Assert.Equal("600|2", site.Query("SELECT PayAmt || '|' || PayMethod FROM Payment WHERE ClientID = 'PAYC2' AND PayRetainer = 0"))
        Assert.Equal("{CLIENT RETAINER}|400", site.Query("SELECT TransactionTable.ProjectID || '|' || PayAmt FROM Payment JOIN TransactionTable ON TransactionTable.PayID = Payment.PayID WHERE Payment.ClientID = 'PAYC2' AND PayRetainer = -1"))
        b.Post(Form(b, "chkHidePaidInvoices", "on"))
        Assert.DoesNotContain("<td>PAYP2</td><td>P2001</td>", b.Html)
    End Sub

    ' A retainer recorded for a project.
    <Fact>
    Public Sub RecordsAProjectRetainer()
        Dim b As Browser = Open("PAYC5")
        ' The project is entered in its own post first, so the retainer saved next is recorded
        ' against PAYP5.
        b.Post(Form(b, "txtProjectID", "PAYP5"))
        b.Post(Form(b, "chkApplyRet", "on", "ddPayMethod", "Cash", "txtAmount", "250", "btnSave.x", "1", "btnSave.y", "1"))
        Assert.Contains("Retainer recorded successfully.", b.Html)
        Assert.Equal("250", Box(b, "txtProjectRetainerAvailable"))
        ' Cash is stored as method 1 (Check was 2 in the test above), and the retainer's
        ' transaction row carries the project's ID.
        Assert.Equal("PAYP5|250|1", site.Query("SELECT TransactionTable.ProjectID || '|' || PayAmt || '|' || PayMethod FROM Payment JOIN TransactionTable ON TransactionTable.PayID = Payment.PayID WHERE Payment.ClientID = 'PAYC5' AND PayRetainer = -1"))
    End Sub

    ' Use Retainer for more than the client's retainer (100) is refused and nothing is written.
    <Fact>
    Public Sub UseRetainerBeyondWhatIsAvailableIsRefused()
        Dim b As Browser = Open("PAYC3")
        b.Post(Form(b, "ddPayMethod", "Use Retainer", "txtAmount", "300", "txtrem", "0", "grdApplyPayments$ctl03$chkSelInv", "on",
                    "grdApplyPayments$ctl03$txtAmntApp", "300", "btnSave.x", "1", "btnSave.y", "1"))
        Assert.Contains("is 100 .You are trying to apply a retainer amount of 300.", b.Html)
        ' No transaction of P3001 gets a PayID, so the refusal leaves nothing written.
        Assert.Equal("0", site.Query("SELECT COUNT(*) FROM TransactionTable WHERE TransactionInvNum = 'P3001' AND PayID IS NOT NULL"))
    End Sub

    ' Use Retainer takes the project's retainer (150) first, then the client's (CRA 50).
    <Fact>
    Public Sub UseRetainerTakesTheProjectRetainerFirstThenTheClients()
        Dim b As Browser = Open("PAYC4")
        b.Post(Form(b, "txtProjectID", "PAYP4"))
        ' Worked numbers: 200 is applied to P4001 from retainers alone. 150 comes from PAYP4's
        ' retainer, leaving it at 0, and the other 50 comes from the client's.
        b.Post(Form(b, "ddPayMethod", "Use Retainer", "txtAmount", "200", "txtrem", "0", "grdApplyPayments$ctl03$chkSelInv", "on",
                    "grdApplyPayments$ctl03$txtAmntApp", "200", "btnSave.x", "1", "btnSave.y", "1"))
        Assert.Contains("Payment recorded successfully.", b.Html)
        Assert.Equal("0", Box(b, "txtProjectRetainerAvailable"))
        Assert.Equal("50", Box(b, "txtClientRetainerAvailable"))
        ' The single transaction row records 200 applied, all 200 of it from retainers, 50 of that
        ' in CRA, and the payment's method as A.
        Assert.Equal("200|200|50|A", site.Query("SELECT TransactionPayAmtApplied || '|' || InvRetainerAmtApplied || '|' || CRA || '|' || PayMethod FROM TransactionTable JOIN Payment ON Payment.PayID = TransactionTable.PayID WHERE TransactionInvNum = 'P4001'"))
    End Sub

    ' Deleting the selected payment gives the invoice its balance back.
    <Fact>
    Public Sub DeletingAPaymentRestoresTheBalance()
        Dim b As Browser = Open("PAYC6")
        Assert.Contains("<td>400</td><td>100</td><td>300</td>", b.Html)
        b.Post(Form(b, "__EVENTTARGET", "gridPreviousPayments$ctl03$ctl00"))
        ' lnkDelete acts on the payment chosen in the previous post; afterwards both its
        ' transaction rows and its Payment row must be gone.
        b.Post(Form(b, "__EVENTTARGET", "lnkDelete"))
        Assert.Equal("0", site.Query("SELECT COUNT(*) FROM TransactionTable WHERE PayID = 'b6000000-0000-0000-0000-000000000001'"))
        Assert.Equal("0", site.Query("SELECT COUNT(*) FROM Payment WHERE PayID = 'b6000000-0000-0000-0000-000000000001'"))
        b.Post(Form(b, "txtInv_ClientID", "PAYC6"))
        Assert.Contains("<td>400</td><td>0</td><td>400</td>", b.Html)
    End Sub

    ' A retainer that an invoice has already drawn on (60 of 100) is not deleted.
    <Fact>
    Public Sub AnAppliedRetainerIsNotDeleted()
        Dim b As Browser = Open("PAYC7")
        ' The retainer sits in grid row ctl04, one row after the ctl03 the other tests pick; the
        ' assert below confirms the right payment was chosen.
        b.Post(Form(b, "__EVENTTARGET", "gridPreviousPayments$ctl04$ctl00"))
        Assert.Equal("b7000000-0000-0000-0000-000000000001", Box(b, "txtPreviousPayment"))
        b.Post(Form(b, "__EVENTTARGET", "lnkDelete"))
        Assert.Contains("This retainer has already been applied to invoices and cannot be deleted.", b.Html)
        Assert.Equal("1", site.Query("SELECT COUNT(*) FROM Payment WHERE PayID = 'b7000000-0000-0000-0000-000000000001'"))
    End Sub

    ' Cancel clears the selection and hides the invoices.
    <Fact>
    Public Sub CancelClearsTheForm()
        Dim b As Browser = Open("PAYC1")
        b.Post(Form(b, "btnNew.x", "1", "btnNew.y", "1"))
        b.Post(Form(b, "__EVENTTARGET", "lnkCancel"))
        Assert.Equal("", Box(b, "txtInv_ClientID"))
        Assert.DoesNotContain("grdApplyPayments", b.Html)
    End Sub

    ' Print opens the report viewer.
    <Fact>
    Public Sub PrintOpensTheReportViewer()
        Dim b As Browser = Open("PAYC1")
        b.Post(Form(b, "__EVENTTARGET", "lnkPrint"))
        Assert.Contains("Report_View.aspx", b.Html)
    End Sub

    ' Close goes back to the main menu.
    <Fact>
    Public Sub CloseGoesBackToTheMenu()
        Dim b As Browser = Open("PAYC1")
        b.Post(Form(b, "btnClose.x", "1", "btnClose.y", "1"))
        Assert.Contains("LogoutNavigator();", b.Html)
    End Sub

    ' The payment page, behind the licence check, with the invoices of a client.
    Private Function Open(ByVal client As String) As Browser
        ' The page named in go is opened through TestSession.aspx. Posting a client ID then fills
        ' the invoice grids that every test starts from.
        Dim b As Browser = site.NewBrowser()
        b.Get("TestSession.aspx?go=DORVEDOR_Payments/Payment.aspx")
        b.Post(Form(b, "txtInv_ClientID", client))
        Return b
    End Function

    Private Shared Function Box(ByVal b As Browser, ByVal name As String) As String
        ' The name is escaped because grid field names contain $. A missing input or a missing
        ' value attribute yields "" rather than an error, because a failed Match has an empty
        ' Value and empty groups.
        Dim input As String = Regex.Match(b.Html, "<input [^>]*name=""" & Regex.Escape(name) & """[^>]*>").Value
        Return WebUtility.HtmlDecode(Regex.Match(input, "value=""([^""]*)""").Groups(1).Value)
    End Function

    ' The form as a browser posts it (text boxes, selected options, ticked boxes), with the given changes.
    Private Shared Function Form(ByVal b As Browser, ByVal ParamArray changes() As String) As Dictionary(Of String, String)
        ' Built from b.Html, the last response, so each post carries the fields of the page as it
        ' now stands.
        Dim f As New Dictionary(Of String, String)
        ' The lookahead keeps only text and checkbox inputs and captures the type in group 1; the
        ' negative lookahead drops disabled ones. Hidden, radio and image inputs are not collected
        ' here.
        For Each m As Match In Regex.Matches(b.Html, "<input (?=[^>]*type=""(text|checkbox)"")(?![^>]*disabled)[^>]*>")
            Dim name As String = Regex.Match(m.Value, "name=""([^""]+)""").Groups(1).Value
            If m.Groups(1).Value = "text" Then
                ' Text boxes are sent even when empty; checkboxes are sent only when ticked,
                ' always with the value "on".
                f(name) = WebUtility.HtmlDecode(Regex.Match(m.Value, "value=""([^""]*)""").Groups(1).Value)
            ElseIf m.Value.Contains("checked=""checked""") Then
                f(name) = "on"
            End If
        Next
        For Each m As Match In Regex.Matches(b.Html, "<select [^>]*name=""([^""]+)""(?![^>]*disabled)[^>]*>.*?</select>", RegexOptions.Singleline)
            Dim selected As Match = Regex.Match(m.Value, "<option selected=""selected"" value=""([^""]*)""")
            ' A drop-down with no option marked selected posts its first option, as a browser
            ' does; a list box (it has a size attribute) posts nothing.
            If Not selected.Success AndAlso Not m.Value.Contains(" size=") Then selected = Regex.Match(m.Value, "<option[^>]* value=""([^""]*)""")
            If selected.Success Then f(m.Groups(1).Value) = WebUtility.HtmlDecode(selected.Groups(1).Value)
        Next
        ' changes is read as name, value pairs that add or overwrite fields, so ("txtAmount",
        ' "1000", "txtrem", "400") sets two fields. An odd count makes changes(i + 1) run past the
        ' end.
        For i As Integer = 0 To changes.Length - 1 Step 2
            f(changes(i)) = changes(i + 1)
        Next
        Return f
    End Function
End Class
