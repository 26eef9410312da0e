Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports Microsoft.Data.Sqlite
Imports Xunit

''' <summary>Starts the site through run.sh on a free port with fresh data; stops it at the end.</summary>
Public Class SiteFixture
    Implements IDisposable

    Public ReadOnly Root As String ' the repository: run.sh and src/
    Public ReadOnly BaseUrl As String
    Public ReadOnly DbFile As String
    Private ReadOnly Scratch As String
    Private ReadOnly Run As Process

    Public Sub New()
        Root = AppContext.BaseDirectory
        While Not File.Exists(Path.Combine(Root, "run.sh"))
            Root = Path.GetDirectoryName(Root.TrimEnd("/"c))
        End While
        Scratch = Directory.CreateTempSubdirectory("travel-tests-").FullName
        DbFile = Path.Combine(Scratch, "travel.db")
        Dim l = New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        BaseUrl = $"http://127.0.0.1:{port}/"
        Dim psi = New ProcessStartInfo("bash", {"-c", $"exec setsid ./run.sh {port} >""$TRAVEL_SCRATCH/run.log"" 2>&1"}) With {.WorkingDirectory = Root}
        psi.Environment("TRAVEL_SCRATCH") = Scratch
        psi.Environment("TRAVEL_DB") = DbFile
        Run = Process.Start(psi)
        ' the site answers once mono is up; the first request compiles pages
        Try
            Using c = NewClient()
                Dim deadline = DateTime.Now.AddSeconds(240)
                Do
                    If Run.HasExited Then Throw New Exception("run.sh stopped: " & File.ReadAllText(Path.Combine(Scratch, "run.log")))
                    Try
                        Dim code = CInt(Fetch(c, "admin/login.aspx").StatusCode)
                        If code <> 502 AndAlso code <> 503 AndAlso code <> 504 Then Exit Do
                    Catch ex As AggregateException
                    End Try
                    If DateTime.Now > deadline Then Throw New TimeoutException("the site did not answer; logs in " & Scratch)
                    Threading.Thread.Sleep(500)
                Loop
            End Using
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    ''' <summary>A browser-like client: its own cookies, redirects not followed.</summary>
    Public Function NewClient() As HttpClient
        Dim h = New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = False}
        Return New HttpClient(h) With {.BaseAddress = New Uri(BaseUrl), .Timeout = TimeSpan.FromSeconds(180)}
    End Function

    ''' <summary>A client signed in as user (the sample users' passwords are their names)</summary>
    Public Function SignedIn(user As String) As HttpClient
        Dim c = NewClient()
        Fetch(c, "admin/login.aspx", "username", user, "password", user)
        Return c
    End Function

    ''' <summary>GET the url, or POST the form given as name, value, name, value...</summary>
    Public Shared Function Fetch(c As HttpClient, url As String, ParamArray form() As String) As HttpResponseMessage
        If form.Length = 0 Then Return c.GetAsync(url).Result
        Dim fields = Enumerable.Range(0, form.Length \ 2).Select(Function(i) New KeyValuePair(Of String, String)(form(2 * i), form(2 * i + 1)))
        Return c.PostAsync(url, New FormUrlEncodedContent(fields)).Result
    End Function

    ''' <summary>Follows the redirects of a response with GETs, as a browser does.</summary>
    Public Shared Function Follow(c As HttpClient, r As HttpResponseMessage) As HttpResponseMessage
        For i = 1 To 10
            If CInt(r.StatusCode) < 300 OrElse CInt(r.StatusCode) > 399 OrElse r.Headers.Location Is Nothing Then Exit For
            r = c.GetAsync(New Uri(r.RequestMessage.RequestUri, r.Headers.Location)).Result
        Next
        Return r
    End Function

    Public Shared Function Text(r As HttpResponseMessage) As String
        Return r.Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>Runs SQL on the site's db file; values are bound as @p0, @p1...</summary>
    Public Function Query(sql As String, ParamArray values() As Object) As List(Of Object())
        Dim rows = New List(Of Object())
        Using cn = New SqliteConnection("Data Source=" & DbFile), cmd = cn.CreateCommand()
            cn.Open()
            cmd.CommandText = sql
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            Using rd = cmd.ExecuteReader()
                While rd.Read()
                    Dim row(rd.FieldCount - 1) As Object
                    rd.GetValues(row)
                    rows.Add(row)
                End While
            End Using
        End Using
        Return rows
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", {"-TERM", "--", "-" & Run.Id}).WaitForExit()
        Run.WaitForExit(30000)
    End Sub
End Class

<CollectionDefinition("Site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SiteFixture)
End Class
