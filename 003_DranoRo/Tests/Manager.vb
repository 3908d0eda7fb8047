Imports System.Collections
Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports Npgsql

' Test-side helpers: the test database, a manager window per test, and a timer that answers the
' modal boxes (MessageBox, InputBox, dialogs) which the manager's own code raises.
Public Class ManagerDb
    Public Const Name As String = "galnorex_mgr_test"
    Private Shared ReadOnly Here As String = Path.GetDirectoryName(GetType(ManagerDb).Assembly.Location)
    Public Shared ReadOnly Root As String = FindRoot()
    ' The tests' folders (INI files, web folders), emptied at each run.
    Public Shared ReadOnly Temp As String = Path.Combine(Path.GetTempPath(), "dranoro-tests")

    Public Sub New()
        If Directory.Exists(Temp) Then Directory.Delete(Temp, True)
        Dim p As Process = Process.Start(New ProcessStartInfo("bash", Path.Combine(Root, "001_GALNOREX/db/setup.sh") & " " & Name) With {.UseShellExecute = False})
        p.WaitForExit()
        If p.ExitCode <> 0 Then Throw New Exception("setup.sh failed")
        Scalar(File.ReadAllText(Path.Combine(Here, "testdata.sql")))
    End Sub

    Private Shared Function FindRoot() As String
        Dim d As String = Here
        Do Until Directory.Exists(Path.Combine(d, "001_GALNOREX"))
            d = Path.GetDirectoryName(d)
        Loop
        Return d
    End Function

    Public Shared Function Scalar(ByVal sql As String) As Object
        Using c As New NpgsqlConnection("Host=localhost;Username=VelroVioSQL;Password=YOUR_DB_PASSWORD;Database=" & Name)
            c.Open()
            Return New NpgsqlCommand(sql, c).ExecuteScalar()
        End Using
    End Function
End Class

<CollectionDefinition("manager")>
Public Class ManagerCollection
    Implements ICollectionFixture(Of ManagerDb)
End Class

' Answers modal windows in the order given: a button's text ("OK", "Yes", "No", "Cancel"), or
' "=text" to type text into an input box and press OK. Unlisted boxes are closed. Seen holds
' "caption: message" of each, Forms the windows.
Public Class Modal
    Implements IDisposable
    Public ReadOnly Seen As New List(Of String)
    Public ReadOnly Forms As New List(Of Form)
    Private ReadOnly answers As New Queue(Of String)
    Private WithEvents t As New Timer With {.Interval = 100}

    Public Sub New(ByVal ParamArray answers() As String)
        For Each a As String In answers
            Me.answers.Enqueue(a)
        Next
        t.Start()
    End Sub

    Private Sub t_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles t.Tick
        For Each f As Form In New ArrayList(Application.OpenForms)
            If Not f.Modal OrElse Not f.Visible OrElse Forms.Contains(f) Then Continue For
            Forms.Add(f)
            Dim msg As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Seen.Add(f.Text & ": " & If(msg Is Nothing, "", msg.GetValue(f)))
            Dim answer As String = If(answers.Count > 0, answers.Dequeue(), "")
            If answer.StartsWith("=") Then
                For Each c As Control In f.Controls
                    If TypeOf c Is TextBox Then c.Text = answer.Substring(1)
                Next
                answer = "OK"
            End If
            Dim button As Button = Nothing
            For Each c As Control In f.Controls
                If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = answer Then button = c
            Next
            If button Is Nothing Then f.Close() Else button.PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        t.Stop()
        t.Dispose()
    End Sub
End Class

Public Module Ui
    Public Const Db As String = ManagerDb.Name

    ' A manager window as Sub Main shows it (splash set), its INI file in a folder of its own.
    Public Function OpenManager(ByVal appPath As String) As frmWebiServer
        mdlGProc.APP_PATH = appPath
        mdlGProc.frmsplash = New frmAbout
        Dim f As New frmWebiServer
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Public Function NewFolder() As String
        Dim d As String = Path.Combine(ManagerDb.Temp, Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ' Runs a bash command line and returns what it printed.
    Public Function RunBash(ByVal args As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo("bash", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim output As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return output
    End Function

    ' Copies the site's folder (without obj/) into a folder of the test's.
    Public Sub CopySite(ByVal source As String, ByVal target As String)
        For Each f As String In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
            Dim rel As String = f.Substring(source.Length + 1)
            If rel.StartsWith("obj" & Path.DirectorySeparatorChar) Then Continue For
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(target, rel)))
            File.Copy(f, Path.Combine(target, rel))
        Next
    End Sub

    Public Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    ' Step 1 as a user fills it: SQL Server mode, this machine's PostgreSQL, the test database.
    Public Sub EnterServer(ByVal f As frmWebiServer)
        If Not f.chkSQLServer.Checked Then Raise(f.chkSQLServer, "OnClick", EventArgs.Empty)
        f.txtServerName.Text = "localhost"
        f.txtSaID.Text = "VelroVioSQL"
        f.txtSaPwd.Text = "YOUR_DB_PASSWORD"
    End Sub

    Public Sub Verify(ByVal f As frmWebiServer, Optional ByVal database As String = Db)
        EnterServer(f)
        f.cmbDatabaseNames.Text = database
        f.cmdVerify.PerformClick()
    End Sub

    ' Raises a control's event the way WinForms does, through its protected On... method.
    Public Sub Raise(ByVal c As Control, ByVal onMethod As String, ByVal e As EventArgs)
        c.GetType().GetMethod(onMethod, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {e.GetType()}, Nothing).Invoke(c, New Object() {e})
    End Sub

    Public Sub ClickLink(ByVal l As LinkLabel)
        Raise(l, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(l.Links(0)))
    End Sub
End Module

' The site's login page as a browser uses it: GET, then post the form back with its hidden fields.
Public Class WebLogin
    Private ReadOnly cookies As New Net.CookieContainer()
    Private html As String
    Public Url As String

    Public Sub New(ByVal pageUrl As String)
        Send(pageUrl, Nothing)
    End Sub

    Public Sub Post(ByVal fields As String)
        For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            fields &= "&" & m.Groups(1).Value & "=" & Uri.EscapeDataString(Net.WebUtility.HtmlDecode(m.Groups(2).Value))
        Next
        Send(Url, fields)
    End Sub

    Private Sub Send(ByVal pageUrl As String, ByVal body As String)
        Dim req As Net.HttpWebRequest = CType(Net.WebRequest.Create(pageUrl), Net.HttpWebRequest)
        req.CookieContainer = cookies
        req.Timeout = 120000
        If body IsNot Nothing Then
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            Using w As New StreamWriter(req.GetRequestStream())
                w.Write(body)
            End Using
        End If
        Using resp As Net.WebResponse = req.GetResponse(), r As New StreamReader(resp.GetResponseStream())
            html = r.ReadToEnd()
            Url = resp.ResponseUri.ToString()
        End Using
    End Sub
End Class
