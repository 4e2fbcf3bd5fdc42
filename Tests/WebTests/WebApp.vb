Imports System.Diagnostics
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports GARRATO.GarroNex.BLL

' The main web app (ASP) hosted as the README starts it (scripts/web-start.sh: nginx in front of
' fastcgi-mono-server4) on loopback port 8094 (or GARRONEX_WEBTEST_PORT), from a copy of its app root whose config.txt points at
' a test database made once per run like Tests/DatabaseFixture.cs does: created from schema.sql with
' isql-fb, brought to the required schema by the program's own upgrade, as admin/admin.
'
' The login page's licence check (no subscription) refuses every login, so the tests sign in behind
' it: the copy holds behind/behindlogin.aspx, which does what the login handler does once the check
' passes (business-layer login, the principal in the session, the forms ticket).
Public Class WebApp
    Implements IDisposable

    Public Shared ReadOnly Port As Integer = If(Environment.GetEnvironmentVariable("GARRONEX_WEBTEST_PORT"), "8094")
    Public Shared ReadOnly DbPath As String = If(Environment.GetEnvironmentVariable("GARRONEX_WEBTEST_DB"), "/var/lib/firebird/3.0/data/garronex-webtest.fdb")
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "garronex-011-tests-app-" & Port)
    Public Shared Principal As System.Security.Principal.IPrincipal

    Public Sub New()
        Dim pw As String = File.ReadAllLines("/etc/firebird/3.0/SYSDBA.password").First(Function(l) l.StartsWith("ISC_PASSWORD=")).Substring(13).Trim(""""c, "'"c)
        Dim db As String = "127.0.0.1:" & DbPath
        Isql(pw, "DROP DATABASE;", db, False)
        Isql(pw, "CREATE DATABASE '" & db & "' PAGE_SIZE 16384 DEFAULT CHARACTER SET UTF8;", Nothing, True)
        Isql(pw, Nothing, "-bail -i """ & Path.Combine(RepoRoot, "GARRATO.GarroNex.BLL", "db", "schema.sql") & """ " & db, True)
        Dim cs As String = "DataSource=127.0.0.1;Port=3050;Database=" & DbPath & ";User=SYSDBA;Password=" & pw & ";Dialect=3;Charset=UTF8;ServerType=0;Pooling=true"
        Dim config As String = Path.Combine(Path.GetDirectoryName(GetType(GARRATO.Profile.GarroNexConnectionSettings).Assembly.Location), "config.txt")
        File.WriteAllText(config, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf & "<configuration>" & vbLf & vbTab & "<ConnectionType>DataBase</ConnectionType>" & vbLf &
            vbTab & "<DataBaseType>FireBird</DataBaseType>" & vbLf & vbTab & "<DataBaseConnectionString>" & System.Security.SecurityElement.Escape(cs) & "</DataBaseConnectionString>" & vbLf & "</configuration>" & vbLf)
        ' the program's own upgrade, as the desktop runs it at login
        AyaBizUtils.Initialize()
        AyaBizUtils.Login("admin", "admin")
        If AyaBizUtils.SchemaOutdated Then
            AyaBizUtils.UpdateSchema()
            AyaBizUtils.Initialize()
            AyaBizUtils.Login("admin", "admin")
        End If
        Principal = Thread.CurrentPrincipal
        If Not Principal.Identity.IsAuthenticated Then Throw New InvalidOperationException("admin login failed on the test database")

        Dim src As String = Path.Combine(RepoRoot, "ASP", "src")
        If Not File.Exists(Path.Combine(src, "bin", "App.dll")) Then Throw New InvalidOperationException("ASP is not built: " & src)
        If Directory.Exists(Root) Then Directory.Delete(Root, True)
        Copy(src, Root)
        File.Copy(config, Path.Combine(Root, "bin", "config.txt"), True)
        Copy(Path.Combine(Path.GetDirectoryName(GetType(WebApp).Assembly.Location), "behind"), Path.Combine(Root, "behind"))
        Using p As Process = Process.Start(New ProcessStartInfo("bash", """" & Path.Combine(RepoRoot, "scripts", "web-start.sh") & """ """ & Root & """ " & Port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            p.StandardOutput.ReadToEnd()
            p.WaitForExit()
        End Using
        ' ready when the login page answers (the first request starts the app)
        For i As Integer = 1 To 60
            If New Browser().Get("login.aspx").Status = HttpStatusCode.OK Then Exit For
            Thread.Sleep(1000)
        Next
    End Sub

    ''' <summary>Acts in this test's thread as the administrator (for seeding records through the business layer).</summary>
    Public Sub UseAdmin()
        Thread.CurrentPrincipal = Principal
    End Sub

    Public Shared ReadOnly Property RepoRoot As String
        Get
            Dim d As String = Path.GetDirectoryName(GetType(WebApp).Assembly.Location)
            While d IsNot Nothing AndAlso Not File.Exists(Path.Combine(d, "Directory.Build.props"))
                d = Path.GetDirectoryName(d)
            End While
            Return d
        End Get
    End Property

    Private Shared Sub Copy(from As String, [to] As String)
        Directory.CreateDirectory([to])
        For Each f As String In Directory.GetFiles(from)
            File.Copy(f, Path.Combine([to], Path.GetFileName(f)), True)
        Next
        For Each d As String In Directory.GetDirectories(from)
            If Path.GetFileName(d) <> "obj" Then Copy(d, Path.Combine([to], Path.GetFileName(d)))
        Next
    End Sub

    Private Shared Sub Isql(pw As String, input As String, args As String, mustSucceed As Boolean)
        Dim si As New ProcessStartInfo("isql-fb", "-q -user SYSDBA -password " & pw & If(args Is Nothing, "", " " & args)) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p As Process = Process.Start(si)
            If input IsNot Nothing Then p.StandardInput.WriteLine(input)
            p.StandardInput.Close()
            Dim err As String = p.StandardError.ReadToEnd()
            p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            If mustSucceed AndAlso (p.ExitCode <> 0 OrElse err.Trim() <> "") Then Throw New InvalidOperationException("isql-fb " & args & " failed: " & err)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each pidFile As String In {"fastcgi.pid", "nginx.pid"}
            Try
                Process.Start("kill", File.ReadAllText(Path.Combine("/tmp/garronex-web-" & Port, pidFile)).Trim()).WaitForExit()
            Catch ex As Exception
            End Try
        Next
    End Sub
End Class

<CollectionDefinition("Web")>
Public Class WebCollection
    Implements ICollectionFixture(Of WebApp)
End Class

''' <summary>One user's browser: a cookie jar, requests without following redirects, and the page's postback fields.</summary>
Public Class Browser
    Public ReadOnly Cookies As New CookieContainer()

    ' A fresh browser signed in as the administrator.
    Public Shared Function Admin() As Browser
        Dim b As New Browser()
        Assert.True(b.SignIn("admin", "admin"))
        Return b
    End Function

    Public Class Reply
        Public Status As HttpStatusCode
        Public Location As String
        Public ContentType As String
        Public Body As String
    End Class

    Public Shared Function Url(page As String) As String
        Return "http://127.0.0.1:" & WebApp.Port & "/" & page
    End Function

    Public Function [Get](page As String) As Reply
        Return Send(page, Nothing)
    End Function

    Public Function Send(page As String, post As String) As Reply
        Dim r As HttpWebRequest = CType(WebRequest.Create(Url(page)), HttpWebRequest)
        r.AllowAutoRedirect = False
        r.CookieContainer = Cookies
        r.Timeout = 120000
        If post IsNot Nothing Then
            r.Method = "POST"
            r.ContentType = "application/x-www-form-urlencoded"
            Dim b As Byte() = Encoding.UTF8.GetBytes(post)
            Using s As Stream = r.GetRequestStream()
                s.Write(b, 0, b.Length)
            End Using
        End If
        Dim w As HttpWebResponse
        Try
            w = CType(r.GetResponse(), HttpWebResponse)
        Catch e As WebException When e.Response IsNot Nothing
            w = CType(e.Response, HttpWebResponse)
        End Try
        Using w
            Using sr As New StreamReader(w.GetResponseStream(), Encoding.UTF8)
                Return New Reply With {.Status = w.StatusCode, .Location = w.Headers("Location"), .ContentType = w.ContentType, .Body = sr.ReadToEnd()}
            End Using
        End Using
    End Function

    ''' <summary>Signs in behind the login page's licence check (see WebApp); true when the business layer accepted the login.</summary>
    Public Function SignIn(login As String, password As String) As Boolean
        Return [Get]("behind/behindlogin.aspx?u=" & Uri.EscapeDataString(login) & "&p=" & Uri.EscapeDataString(password)).Body.Contains("signed in")
    End Function

    ''' <summary>A postback of the page's form: its hidden state fields (but those given), then the given fields (name, value, ...).</summary>
    Public Shared Function PostBack(html As String, ParamArray fields As String()) As String
        Dim sb As New StringBuilder()
        For Each m As Match In Regex.Matches(html, "<input[^>]*type=""hidden""[^>]*>")
            Dim name As String = Regex.Match(m.Value, "name=""([^""]*)""").Groups(1).Value
            If name.StartsWith("__") AndAlso Array.IndexOf(fields, name) Mod 2 <> 0 Then
                sb.Append("&" & WebUtility.UrlEncode(name) & "=" & WebUtility.UrlEncode(System.Net.WebUtility.HtmlDecode(Regex.Match(m.Value, "value=""([^""]*)""").Groups(1).Value)))
            End If
        Next
        For i As Integer = 0 To fields.Length - 2 Step 2
            sb.Append("&" & WebUtility.UrlEncode(fields(i)) & "=" & WebUtility.UrlEncode(fields(i + 1)))
        Next
        Return sb.ToString().TrimStart("&"c)
    End Function
End Class
