' The site under test: started once for the whole run by start.sh on ports of its own and a new
' database, with an HTTP client for its pages, direct database access, and a request context for
' calling the site's classes in process.
<CollectionDefinition("Site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of Site)
End Class

Public Class Site
    Implements IDisposable

    Public Const SitePort As Integer = 18180, SqlPort As Integer = 14380, FcgiPort As Integer = 19180
    Public Shared ReadOnly Top As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(Site).Assembly.CodeBase).LocalPath), "..", ".."))
    Public Const RunDir As String = "/tmp/travel-tests"
    Public Shared ReadOnly WebRoot As String = RunDir & "/site/"
    Public Shared ReadOnly BaseUrl As String = "http://127.0.0.1:" & SitePort & "/Admin/"
    Public Shared ReadOnly ConnStr As String = "Data Source=127.0.0.1," & SqlPort & ";Initial Catalog=Travel;User ID=sa;Password=sa;Encrypt=False"
    Private ReadOnly Server As Process

    Public Sub New()
        Server = Bash("bash start.sh stop; rm -rf " & RunDir & " && mkdir -p " & RunDir & " && exec bash start.sh > " & RunDir & "/start.log 2>&1")
        Dim w As New Web, t As DateTime = Now.AddSeconds(60)
        Do
            Threading.Thread.Sleep(500)
            Try
                If w.Get("login.aspx").Status = 200 Then Exit Do
            Catch ex As WebException
            End Try
            If Now > t Then
                Dispose()
                Throw New TimeoutException("The site did not answer; see " & RunDir & "/start.log")
            End If
        Loop
        ' Look-up rows that the tests share: countries 1-3 (2 inactive), companies 1-2, applications 1-2
        Exec("INSERT INTO Country (Name_Unused, IsActiveWebsite) VALUES ('Egypt', 1), ('France', 0), ('Jordan', 1)")
        Exec("INSERT INTO Company (Name_Unused) VALUES ('Alpha & <b>Co</b>'), ('Beta Co')")
        Exec("INSERT INTO Application (ApplicationName) VALUES ('Booking'), ('Accounting')")
    End Sub

    ' A command run by bash in the project's folder with this run's start.sh settings
    Private Shared Function Bash(ByVal cmd As String) As Process
        Dim psi As New ProcessStartInfo("bash", "-c """ & cmd & """") With {.UseShellExecute = False, .WorkingDirectory = Top}
        Dim env As StringDictionary = psi.EnvironmentVariables
        env("SITE_PORT") = SitePort : env("SQL_PORT") = SqlPort : env("FCGI_PORT") = FcgiPort
        env("RUN_DIR") = RunDir : env("NO_BUILD") = "1" : env("NEW_DB") = "1"
        Return Process.Start(psi)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Bash("bash start.sh stop").WaitForExit()
        If Not Server.WaitForExit(10000) Then Server.Kill()
    End Sub

    Private Shared Function Command(ByVal c As SqlConnection, ByVal sql As String, ByVal values() As Object) As SqlCommand
        c.Open()
        Dim cmd As New SqlCommand(sql, c)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd
    End Function

    ' Runs a statement with the values as @p0, @p1 ...; returns the first value it selects
    Public Shared Function Exec(ByVal sql As String, ParamArray values() As Object) As Object
        Using c As New SqlConnection(ConnStr)
            Return Command(c, sql, values).ExecuteScalar()
        End Using
    End Function

    ' A row as column -> value
    Public Shared Function Row(ByVal sql As String, ParamArray values() As Object) As Dictionary(Of String, Object)
        Using c As New SqlConnection(ConnStr), dr As SqlDataReader = Command(c, sql, values).ExecuteReader()
            If Not dr.Read() Then Return Nothing
            Dim d As New Dictionary(Of String, Object)
            For i As Integer = 0 To dr.FieldCount - 1
                d(dr.GetName(i)) = dr(i)
            Next
            Return d
        End Using
    End Function

    ' A user (password "pw") at a user level with rights on tables: pairs of table name, permission bits
    Public Shared Sub AddUser(ByVal name As String, ByVal level As Integer, ParamArray rights() As Object)
        Exec("DELETE FROM Users WHERE UserName = @p0", name)
        Exec("INSERT INTO Users (UserName, Password, FullName, UserLevel) VALUES (@p0, 'pw', @p0, @p1)", name, level)
        Exec("DELETE FROM UserLevelPermissions WHERE UserLevelID = @p0", level)
        For i As Integer = 0 To rights.Length - 1 Step 2
            Exec("INSERT INTO UserLevelPermissions (UserLevelID, TableName, Permission) VALUES (@p0, @p1, @p2)", level, rights(i), rights(i + 1))
        Next
    End Sub

    ' A request to the site's web root in this thread, with a new session, and a page object on a
    ' base page. The site's settings (web.config) and language file come from the web root; Mono
    ' reads a web root's web.config only for an application marked as hosted.
    Public Shared Function Context() As TestPage
        AppDomain.CurrentDomain.SetData(GetType(Hosting.ApplicationHost).GetField("MonoHostedDataKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), "yes")
        AppDomain.CurrentDomain.SetData(".appPath", WebRoot)
        AppDomain.CurrentDomain.SetData(".appVPath", "/")
        Dim ctx As New HttpContext(New WorkerRequest)
        SessionState.SessionStateUtility.AddHttpSessionStateToContext(ctx, New SessionState.HttpSessionStateContainer("test", New SessionState.SessionStateItemCollection, New HttpStaticObjectsCollection, 20, True, HttpCookieMode.UseCookies, SessionState.SessionStateMode.InProc, False))
        HttpContext.Current = ctx
        Return New TestPage
    End Function

    Private Class WorkerRequest
        Inherits Hosting.SimpleWorkerRequest

        Public Sub New()
            MyBase.New("/", WebRoot, "Admin/test.aspx", "", New StringWriter)
        End Sub

        Public Overrides Function MapPath(ByVal virtualPath As String) As String
            Return Path.Combine(WebRoot, virtualPath.TrimStart("/"c))
        End Function
    End Class
End Class

Public Class TestPage
    Inherits AspNetMaker9_Travel_System_Centralized.AspNetMakerPage

    Public Sub New()
        m_ParentPage = New AspNetMaker9_Travel_System_Centralized
        Language = New cLanguage(Me)
    End Sub
End Class

' A visitor: cookies kept between requests, redirects not followed
Public Class Web
    Public Cookies As New CookieContainer

    Public Class Response
        Public Status As Integer, Location As String, Body As String
    End Class

    Public Function [Get](ByVal url As String) As Response
        Return Send("GET", url, Nothing, Nothing)
    End Function

    ' Form post of "name=value&..." (values URL-encoded by the caller)
    Public Function Post(ByVal url As String, ByVal form As String) As Response
        Return Send("POST", url, "application/x-www-form-urlencoded", Encoding.UTF8.GetBytes(form))
    End Function

    ' Multipart post of fields and one file
    Public Function PostFile(ByVal url As String, ByVal fields As String, ByVal fileField As String, ByVal fileName As String, ByVal content As Byte()) As Response
        Dim b As String = "----testboundary", ms As New MemoryStream
        Dim put = Sub(s As String) ms.Write(Encoding.UTF8.GetBytes(s), 0, Encoding.UTF8.GetByteCount(s))
        For Each f As String In fields.Split("&"c)
            put("--" & b & vbCrLf & "Content-Disposition: form-data; name=""" & f.Split("="c)(0) & """" & vbCrLf & vbCrLf & f.Split("="c)(1) & vbCrLf)
        Next
        If fileName IsNot Nothing Then
            put("--" & b & vbCrLf & "Content-Disposition: form-data; name=""" & fileField & """; filename=""" & fileName & """" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & vbCrLf)
            ms.Write(content, 0, content.Length)
            put(vbCrLf)
        End If
        put("--" & b & "--" & vbCrLf)
        Return Send("POST", url, "multipart/form-data; boundary=" & b, ms.ToArray())
    End Function

    Public Function Login(ByVal user As String, ByVal password As String, Optional ByVal remember As Boolean = False) As Response
        Return Post("login.aspx", "username=" & user & "&password=" & password & IIf(remember, "&type=a", ""))
    End Function

    Private Function Send(ByVal method As String, ByVal url As String, ByVal contentType As String, ByVal body As Byte()) As Response
        Dim req As HttpWebRequest = WebRequest.Create(Site.BaseUrl & url)
        req.Method = method
        req.CookieContainer = Cookies
        req.AllowAutoRedirect = False
        If body IsNot Nothing Then
            req.ContentType = contentType
            Using s As Stream = req.GetRequestStream()
                s.Write(body, 0, body.Length)
            End Using
        End If
        Dim resp As HttpWebResponse
        Try
            resp = req.GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            resp = ex.Response
        End Try
        Using resp
            Using r As New StreamReader(resp.GetResponseStream(), Encoding.UTF8)
                Return New Response With {.Status = resp.StatusCode, .Location = resp.Headers("Location"), .Body = r.ReadToEnd()}
            End Using
        End Using
    End Function
End Class
