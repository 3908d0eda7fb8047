Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' Serves a copy of the site (nginx + fastcgi-mono-server4 on a loopback port) against the test
''' database galnorex_test, with the test-only page TestSession.aspx added to the copy.
''' </summary>
Public Class SiteFixture
    Implements IDisposable

    ''' <summary>The test database: galnorex_test, or the name in GALNOREX_TEST_DB.</summary>
    Public Shared ReadOnly Database As String = If(Environment.GetEnvironmentVariable("GALNOREX_TEST_DB"), "galnorex_test")
    ''' <summary>
    ''' The URL ends with a slash, so Browser.Send resolves page paths such as
    ''' "Reports/Report_View.aspx" under it.
    ''' </summary>
    Public ReadOnly BaseUrl As String
    ''' <summary>
    ''' This is the served copy's folder, and tests add their own pages and files to it.
    ''' </summary>
    Public ReadOnly Root As String
    ''' <summary>
    ''' The run folder is given to site.sh both when starting and when stopping. It lies inside tmp,
    ''' so Dispose stops the server before deleting it.
    ''' </summary>
    Private ReadOnly runDir As String
    Private ReadOnly tmp As String
    Private ReadOnly siteScript As String

    ''' <summary>
    ''' The order is: build the database, load the test data, copy the site, edit its config, then
    ''' start the server. A failing step throws before BaseUrl is set.
    ''' </summary>
    Public Sub New()
        Dim here As String = Path.GetDirectoryName(GetType(SiteFixture).Assembly.Location)
        ' Five levels up from the test output folder is taken as the repository root.
        Dim repo As String = Path.GetFullPath(Path.Combine(here, "..", "..", "..", "..", ".."))
        Dim galnorex As String = Path.Combine(repo, "001_GALNOREX")
        Shell("bash", Path.Combine(galnorex, "db", "setup.sh") & " " & Database)
        ' Each part of the suite keeps its own test data in a testdata*.sql file.
        For Each data As String In Directory.GetFiles(here, "testdata*.sql").OrderBy(Function(f) f)
            ' The script goes to psql on standard input (-f -). ON_ERROR_STOP makes psql exit
            ' non-zero at the first error, which Shell turns into an exception. SET ROLE makes the
            ' rows belong to the site's database role.
            Shell("su", "postgres -c ""psql -q -v ON_ERROR_STOP=1 -d " & Database & " -c 'SET ROLE \""VelroVioSQL\""' -f -""", File.ReadAllText(data))
        Next

        ' The "N" format gives 32 hex digits with no hyphens, so each run gets a fresh folder.
        tmp = Path.Combine(Path.GetTempPath(), "galnorex-test-" & Guid.NewGuid().ToString("N"))
        Root = Path.Combine(tmp, "site")
        runDir = Path.Combine(tmp, "run")
        ' CopyTree leaves out obj and bin folders; the bin folder is filled next from the test
        ' output.
        CopyTree(Path.Combine(galnorex, "src"), Root)
        ' The site runs the assemblies this test run was built with.
        Directory.CreateDirectory(Path.Combine(Root, "bin"))
        ' True lets these DLLs overwrite any file of the same name already in bin.
        For Each dll As String In Directory.GetFiles(here, "*.dll")
            File.Copy(dll, Path.Combine(Root, "bin", Path.GetFileName(dll)), True)
        Next
        Dim config As String = File.ReadAllText(Path.Combine(Root, "web.config"))
        ' Each Replace only acts on this exact text, so a web.config spelled differently keeps its
        ' own value.
        config = config.Replace("key='InitialCatalog' value = 'GALNOREX'", "key='InitialCatalog' value = '" & Database & "'")
        config = config.Replace("key='ShowDisclaimer' value = '0'", "key='ShowDisclaimer' value = '-1'")
        config = config.Replace("key='DisclaimerText' value = ''", "key='DisclaimerText' value = 'Test terms of use'")
        File.WriteAllText(Path.Combine(Root, "web.config"), config)
        ' The page has no markup, because TestSession's Page_Load always ends in a redirect or an
        ' abandoned session.
        File.WriteAllText(Path.Combine(Root, "TestSession.aspx"), "<%@ Page Language=""C#"" AutoEventWireup=""false"" Inherits=""GALNOREX.Tests.TestSession"" %>")

        ' Port 0 lets the system choose a free loopback port. The listener is stopped before
        ' site.sh is started on that port.
        Dim port As Integer = FreePort()
        siteScript = Path.Combine(galnorex, "site.sh")
        Shell("bash", siteScript & " start " & Root & " " & port & " " & runDir)
        BaseUrl = "http://127.0.0.1:" & port & "/"
    End Sub

    Public Function NewBrowser() As Browser
        Return New Browser(BaseUrl)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server is stopped before tmp is deleted, because the run folder lives inside tmp.
        Shell("bash", siteScript & " stop " & runDir)
        Directory.Delete(tmp, True)
    End Sub

    ''' <summary>Runs a SQL statement on the test database and returns its first value as text.</summary>
    Public Function Query(ByVal sql As String) As String
        ' -tA prints bare, unaligned values, one row per line. Trim removes the trailing newline,
        ' so several rows come back as one value per line, as ReportsTests splits them. Double
        ' quotes in the SQL get backslashes for the two quoting layers.
        Return Shell("su", "postgres -c ""psql -tA -d " & Database & " -c \""" & sql.Replace("""", "\\\""") & "\""""").Trim()
    End Function

    Private Shared Function Shell(ByVal exe As String, ByVal args As String, Optional ByVal input As String = Nothing) As String
        ' Standard input is redirected only when there is input to write. Closing it afterwards
        ' ends the script that psql reads with -f -.
        Dim psi As New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .RedirectStandardInput = input IsNot Nothing}
        Using p As Process = Process.Start(psi)
            If input IsNot Nothing Then
                p.StandardInput.Write(input)
                p.StandardInput.Close()
            End If
            Dim output As String = p.StandardOutput.ReadToEnd()
            Dim err As String = p.StandardError.ReadToEnd()
            ' WaitForExit comes after both streams are read, so ExitCode is final when it is
            ' checked.
            p.WaitForExit()
            ' Any non-zero exit throws with the command line and its error output.
            If p.ExitCode <> 0 Then Throw New Exception(exe & " " & args & " failed: " & err)
            Return output
        End Using
    End Function

    Private Shared Sub CopyTree(ByVal source As String, ByVal target As String)
        Directory.CreateDirectory(target)
        For Each f As String In Directory.GetFiles(source)
            ' File.Copy does not overwrite, which is fine here because the target tree is new.
            File.Copy(f, Path.Combine(target, Path.GetFileName(f)))
        Next
        For Each d As String In Directory.GetDirectories(source)
            If Path.GetFileName(d) <> "obj" AndAlso Path.GetFileName(d) <> "bin" Then CopyTree(d, Path.Combine(target, Path.GetFileName(d)))
        Next
    End Sub

    Private Shared Function FreePort() As Integer
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function
End Class

''' <summary>
''' This ties the name "site" to one SiteFixture. xUnit creates it once for every class marked
''' Collection("site"), disposes it after them, and runs those classes one after another.
''' </summary>
<CollectionDefinition("site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SiteFixture)
End Class

''' <summary>A browser session: keeps the cookies, and posts a page's form back with its hidden fields.</summary>
Public Class Browser
    Private ReadOnly baseUrl As String
    ''' <summary>
    ''' The cookies carry the ASP.NET session from one request to the next.
    ''' </summary>
    Private ReadOnly cookies As New CookieContainer()
    ''' <summary>
    ''' Html and Url hold the last response. Post reads the hidden fields from Html and posts back
    ''' to Url.
    ''' </summary>
    Public Html As String = ""
    Public Url As String = ""
    Public Status As Integer

    Public Sub New(ByVal baseUrl As String)
        Me.baseUrl = baseUrl
    End Sub

    Public Function [Get](ByVal page As String) As String
        Return Send(page, Nothing)
    End Function

    ''' <summary>Posts the current page's form with its hidden fields plus the given fields.</summary>
    Public Function Post(ByVal fields As IDictionary(Of String, String)) As String
        Dim form As New Dictionary(Of String, String)
        ' Only hidden inputs written in the order type, name, id, value are carried over. Visible
        ' boxes must be passed in fields.
        For Each m As Match In Regex.Matches(Html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            form(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        ' The given fields override the hidden ones of the same name, such as __EVENTTARGET.
        For Each kv In fields
            form(kv.Key) = kv.Value
        Next
        ' Each key and value is escaped separately, so "gridTE$ctl02$ctl02" is sent as
        ' "gridTE%24ctl02%24ctl02".
        Dim body As String = String.Join("&", form.Select(Function(kv) Uri.EscapeDataString(kv.Key) & "=" & Uri.EscapeDataString(kv.Value)))
        Return Send(Url, body)
    End Function

    ''' <summary>Posts the form back as the link with this text does (a LinkButton, a pager or sort link).</summary>
    Public Function ClickLink(ByVal text As String) As String
        ' This matches the encoded __doPostBack(&#39;target&#39;,&#39;argument&#39;) call directly
        ' followed by the link's HTML-encoded text.
        Dim m As Match = Regex.Match(Html, "__doPostBack\(&#39;([^&]+)&#39;,&#39;([^&]*)&#39;\)""[^>]*>" & Regex.Escape(WebUtility.HtmlEncode(text)) & "</a>")
        If Not m.Success Then Throw New Exception("no link " & text & " in " & Url)
        Return Post(New Dictionary(Of String, String) From {{"__EVENTTARGET", m.Groups(1).Value}, {"__EVENTARGUMENT", m.Groups(2).Value}})
    End Function

    Private Function Send(ByVal page As String, ByVal body As String) As String
        Dim req As HttpWebRequest = CType(WebRequest.Create(New Uri(New Uri(baseUrl), page)), HttpWebRequest)
        req.CookieContainer = cookies
        ' The timeout is 120000 ms, that is 2 minutes.
        req.Timeout = 120000
        If body IsNot Nothing Then
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(body)
            Using s As Stream = req.GetRequestStream()
                s.Write(bytes, 0, bytes.Length)
            End Using
        End If
        Dim resp As HttpWebResponse
        Try
            resp = CType(req.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            resp = CType(ex.Response, HttpWebResponse)
        End Try
        Using reader As New StreamReader(resp.GetResponseStream())
            Html = reader.ReadToEnd()
        End Using
        ' AbsolutePath after any redirects, without the leading slash and the query, so
        ' "/Reports/default.aspx" becomes "Reports/default.aspx".
        Url = resp.ResponseUri.AbsolutePath.TrimStart("/"c)
        Status = CInt(resp.StatusCode)
        resp.Close()
        Return Html
    End Function
End Class

Public Module FormFields
    ''' <summary>Form fields from name, value pairs.</summary>
    Public Function Fields(ByVal ParamArray pairs As String()) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        ' The pairs are read as name then value. An odd count fails at pairs(i + 1), and a
        ' repeated name keeps its last value.
        For i As Integer = 0 To pairs.Length - 1 Step 2
            d(pairs(i)) = pairs(i + 1)
        Next
        Return d
    End Function
End Module
