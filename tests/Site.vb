Imports System.Net
Imports System.Net.Http
Imports Xunit

'
' The site, started through its own start command on free ports with a new data file
'
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' The base address ends in /Admin/, so the relative page names used in the tests resolve under
    ''' it.
    ''' </summary>
    Public ReadOnly BaseUrl As String
    Private ReadOnly m_Process As Process
    ''' <summary>
    ''' A new temporary folder for each fixture is passed to start.sh as DATA_DIR, so every run
    ''' starts with a new data file; Dispose deletes it.
    ''' </summary>
    Private ReadOnly m_DataDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "site-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Binding to port 0 lets the system pick an unused port, and the listener is stopped so that
    ''' the site can take that port.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    Public Sub New()
        ' The folder four levels above the test output folder is taken as the root that holds
        ' start.sh.
        Dim root As String = IO.Path.GetFullPath(IO.Path.Combine(AppContext.BaseDirectory, "../../../.."))
        Dim port As Integer = FreePort()
        ' Standard output is redirected so that the constructor can wait for the script's ready
        ' line.
        Dim psi As New ProcessStartInfo("bash", {IO.Path.Combine(root, "start.sh"), port.ToString()}) With {.RedirectStandardOutput = True}
        ' Each of the other two ports the script reads from the environment gets its own free port
        ' as well.
        psi.Environment("DB_PORT") = FreePort().ToString()
        psi.Environment("FCGI_PORT") = FreePort().ToString()
        psi.Environment("DATA_DIR") = m_DataDir
        m_Process = Process.Start(psi)
        Dim line As String
        ' Reads output until a line starts with "Sign in at", so the constructor blocks until the
        ' site is up. If output ends before that line, it throws.
        Do
            line = m_Process.StandardOutput.ReadLine()
            If line Is Nothing Then Throw New Exception("start.sh ended before the site started")
        Loop Until line.StartsWith("Sign in at")
        BaseUrl = "http://127.0.0.1:" & port & "/Admin/"
    End Sub

    Public Function NewBrowser() As Browser
        Return New Browser(BaseUrl)
    End Function

    ' A value from the site's data file, to see what a page stored
    Public Function Scalar(ByVal sql As String) As Object
        ' Each call opens a new connection to travel.db in the data folder, so tests read and
        ' change the same data the site uses. The call returns the first column of the first row.
        Using c As New Microsoft.Data.Sqlite.SqliteConnection("Data Source=" & IO.Path.Combine(m_DataDir, "travel.db"))
            c.Open()
            Using cmd As Microsoft.Data.Sqlite.SqliteCommand = c.CreateCommand()
                cmd.CommandText = sql
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill(True) ends the whole process tree that the script started, and the wait lets it
        ' exit before the folder is deleted.
        m_Process.Kill(True)
        m_Process.WaitForExit()
        Try
            ' A failure to delete the folder is ignored.
            IO.Directory.Delete(m_DataDir, True)
        Catch
        End Try
    End Sub
End Class

''' <summary>
''' Binds the name "Site" to one shared Site fixture. Every test class marked with this collection
''' gets the same instance, and xUnit runs those classes one after another.
''' </summary>
<CollectionDefinition("Site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of Site)
End Class

'
' A browser: cookies kept, redirects not followed
'
Public Class Browser
    ''' <summary>
    ''' The container is shared with the handler, so cookies set by responses are sent back on later
    ''' requests, and tests can read or add cookies.
    ''' </summary>
    Public ReadOnly Cookies As New CookieContainer
    Private ReadOnly m_Client As HttpClient

    Public Class Answer
        Public Status As Integer
        Public Location As String
        Public Body As String
        Public Headers As Headers.HttpResponseHeaders
        Public ContentHeaders As Headers.HttpContentHeaders
    End Class

    Public Sub New(ByVal baseUrl As String)
        ' Redirects are not followed, so tests can check the 302 status and its Location.
        m_Client = New HttpClient(New HttpClientHandler With {.CookieContainer = Cookies, .AllowAutoRedirect = False}) With {.BaseAddress = New Uri(baseUrl)}
    End Sub

    Private Function Send(ByVal request As HttpRequestMessage) As Answer
        ' The request is sent synchronously, and the body is read by blocking on the result.
        Dim r As HttpResponseMessage = m_Client.Send(request)
        ' Location is an empty string when the response has no Location header.
        Return New Answer With {.Status = CInt(r.StatusCode), .Location = If(r.Headers.Location Is Nothing, "", r.Headers.Location.ToString()),
            .Body = r.Content.ReadAsStringAsync().Result, .Headers = r.Headers, .ContentHeaders = r.Content.Headers}
    End Function

    Public Function GetPage(ByVal url As String) As Answer
        Return Send(New HttpRequestMessage(HttpMethod.Get, url))
    End Function

    ''' <summary>
    ''' fields are name, value pairs in order, so an even count is expected; a repeated name such as
    ''' key_m is sent once per pair.
    ''' </summary>
    Public Function Post(ByVal url As String, ByVal ParamArray fields As String()) As Answer
        Dim pairs As New List(Of KeyValuePair(Of String, String))
        For i As Integer = 0 To fields.Length - 1 Step 2
            pairs.Add(New KeyValuePair(Of String, String)(fields(i), fields(i + 1)))
        Next
        Return Send(New HttpRequestMessage(HttpMethod.Post, url) With {.Content = New FormUrlEncodedContent(pairs)})
    End Function

    ' Sign in through login.aspx
    Public Function SignIn(ByVal user As String, ByVal password As String, Optional ByVal remember As Boolean = False) As Answer
        ' The rememberme field is sent only when asked for.
        If remember Then Return Post("login.aspx", "username", user, "password", password, "rememberme", "a")
        Return Post("login.aspx", "username", user, "password", password)
    End Function
End Class
