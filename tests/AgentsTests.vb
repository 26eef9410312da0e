Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

' Sign-in, the agents list and the agent view, through the running site.
<Collection("Site")>
Public Class AgentsTests
    ''' <summary>
    ''' The fixture shared by every class in the "Site" collection, so all of them use one running
    ''' site and one db file, and rows that a test inserts are still there for the tests that run
    ''' after it.
    ''' </summary>
    Private ReadOnly Site As SiteFixture

    ''' <summary>
    ''' xUnit passes in the collection's single fixture instance; the constructor only keeps it.
    ''' </summary>
    Public Sub New(site As SiteFixture)
        Me.Site = site
    End Sub

    ''' <summary>
    ''' Does a GET and returns the body as text. Redirects are not followed, because the fixture's
    ''' clients turn off automatic redirects.
    ''' </summary>
    Private Shared Function Page(c As Net.Http.HttpClient, url As String) As String
        Return SiteFixture.Text(SiteFixture.Fetch(c, url))
    End Function

    ' AgentIDs of the list rows, in order
    Private Shared Function RowIds(html As String) As Integer()
        ' Takes the number in the div just before each row anchor, in page order, so a test can
        ' check the row order as well as which rows appear.
        Return Regex.Matches(html, "<div>(\d+)</div>\s*<a name=""Agents_list_row_").Select(Function(m) CInt(m.Groups(1).Value)).ToArray()
    End Function

    <Fact>
    Public Sub SignInReturnsToTheSavedUrlAndRefusesBadInput()
        Using c = Site.NewClient()
            ' Not signed in, so the list redirects to sign-in; the site keeps this URL, with its
            ' query, as the place to return to after sign-in.
            Dim r = SiteFixture.Fetch(c, "admin/Agentslist.aspx?start=21")
            Assert.Equal(HttpStatusCode.Redirect, r.StatusCode)
            Assert.EndsWith("/admin/login.aspx", r.Headers.Location.ToString())
            ' Each bad attempt stays on the sign-in page with its message and does not sign in, so
            ' the saved URL survives until the good attempt.
            Assert.Contains("Incorrect user ID or password", SiteFixture.Text(SiteFixture.Fetch(c, "admin/login.aspx", "username", "admin", "password", "wrong")))
            Assert.Contains("Please enter user ID", SiteFixture.Text(SiteFixture.Fetch(c, "admin/login.aspx", "username", "", "password", "admin")))
            Assert.Contains("Please enter password", SiteFixture.Text(SiteFixture.Fetch(c, "admin/login.aspx", "username", "admin", "password", "")))
            ' The user name in capitals still signs in, so the user name match ignores case.
            r = SiteFixture.Fetch(c, "admin/login.aspx", "username", "ADMIN", "password", "admin")
            Assert.Equal("/admin/Agentslist.aspx?start=21", r.Headers.Location.ToString())
            ' The totals shown on the list give 25 agents, so start=21 shows the last five rows,
            ' IDs 21 to 25.
            Assert.Equal(New Integer() {21, 22, 23, 24, 25}, RowIds(SiteFixture.Text(SiteFixture.Follow(c, r))))
        End Using
    End Sub

    <Fact>
    Public Sub RememberMeSignsInAgainInANewSession()
        Dim cookie As String
        Using c = Site.NewClient()
            ' Any value for rememberme counts as ticked; only its presence seems to matter.
            Dim r = SiteFixture.Fetch(c, "admin/login.aspx", "username", "admin", "password", "admin", "rememberme", "a")
            Assert.Equal("/admin/Agentslist.aspx", r.Headers.Location.ToString())
            ' Keeps only the name=value part before the first ";", without the cookie's
            ' attributes, so it can be sent as a plain Cookie header.
            cookie = r.Headers.GetValues("Set-Cookie").First(Function(h) h.StartsWith("Travel_System_Centralized_AutoLogin=")).Split(";"c)(0)
        End Using
        Using c = Site.NewClient()
            ' A new client has no session, so without the remembered cookie it is sent to sign-in.
            Assert.Equal(HttpStatusCode.Redirect, SiteFixture.Fetch(c, "admin/Agentslist.aspx").StatusCode)
            ' A header set here goes out with every request, apart from the client's own cookie
            ' container.
            c.DefaultRequestHeaders.Add("Cookie", cookie)
            Assert.Equal(HttpStatusCode.OK, SiteFixture.Fetch(c, "admin/Agentslist.aspx").StatusCode)
        End Using
        ' a later sign-in without it forgets the remembered user
        Using c = Site.NewClient()
            c.DefaultRequestHeaders.Add("Cookie", cookie)
            Dim r = SiteFixture.Fetch(c, "admin/login.aspx", "username", "staff", "password", "staff")
            ' The Set-Cookie headers are replayed into a jar that already holds the old cookie; a
            ' header that expires it takes it out of the jar.
            Dim jar = New CookieContainer(), siteUri = New Uri(Site.BaseUrl)
            jar.SetCookies(siteUri, cookie)
            For Each h In r.Headers.GetValues("Set-Cookie")
                jar.SetCookies(siteUri, h)
            Next
            Assert.DoesNotContain("AutoLogin", jar.GetCookieHeader(siteUri))
        End Using
    End Sub

    <Fact>
    Public Sub UserWithoutTheListRightGoesToSignIn()
        Using c = Site.NewClient()
            ' with no saved URL the sign-in starts at a list that the user may see
            Assert.Equal("/admin/CompanyTermslist.aspx", SiteFixture.Fetch(c, "admin/login.aspx", "username", "staff", "password", "staff").Headers.Location.ToString())
            ' Staff is signed in at this point, yet the agents list still redirects to sign-in,
            ' just as it does with no session.
            Dim r = SiteFixture.Fetch(c, "admin/Agentslist.aspx")
            Assert.Equal(HttpStatusCode.Redirect, r.StatusCode)
            Assert.EndsWith("/admin/login.aspx", r.Headers.Location.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub ListAgentsPagesSortsAndPrints()
        Using c = Site.SignedIn("admin")
            Dim html = Page(c, "admin/Agentslist.aspx")
            ' With no query the list starts at row 1 and shows 20 rows per page.
            Assert.Equal(Enumerable.Range(1, 20).ToArray(), RowIds(html))
            Assert.Contains("Records&nbsp;1&nbsp;to&nbsp;20&nbsp;of&nbsp;25", html)
            Assert.Contains("href=""Agentsview.aspx?AgentID=1"">View</a>", html)
            Assert.Contains("href=""Agentsedit.aspx?AgentID=1"">Edit</a>", html)
            Assert.Contains("href=""Agentsdelete.aspx?AgentID=1"">Delete</a>", html)
            ' country names come from active countries only; an inactive one shows its ID
            Dim inactive = Site.Query("SELECT [CountryID], [Name_Unused] FROM [Country] WHERE [IsActiveWebsite] = 0").Single()
            ' Query returns values as Object, so the name column is turned into a string before
            ' the search.
            Assert.DoesNotContain(CStr(inactive(1)), html)
            Assert.Contains("<div>Egypt</div>", html)
            Assert.Equal(New Integer() {21, 22, 23, 24, 25}, RowIds(Page(c, "admin/Agentslist.aspx?pageno=2")))
            ' A start past the 25 rows lands on the last page, which begins at row 21.
            Assert.Equal(New Integer() {21, 22, 23, 24, 25}, RowIds(Page(c, "admin/Agentslist.aspx?start=27")))
            ' The page size seems to be kept between requests, so it is set back to 20 before the
            ' sort checks, which expect a 20-row page.
            Assert.Equal(25, RowIds(Page(c, "admin/Agentslist.aspx?RecPerPage=50")).Length)
            Assert.Equal(25, RowIds(Page(c, "admin/Agentslist.aspx?RecPerPage=all")).Length)
            Assert.Equal(20, RowIds(Page(c, "admin/Agentslist.aspx?RecPerPage=20")).Length)
            html = Page(c, "admin/Agentslist.aspx?order=AgentName_Unused&ordertype=DESC")
            ' The expected order comes straight from the db. SQLite integers come back as Long,
            ' hence CLng and then CInt; Take(20) keeps the first page only.
            Dim names = Site.Query("SELECT [AgentID] FROM [Agents] ORDER BY [AgentName_Unused] DESC").Select(Function(r) CInt(CLng(r(0)))).Take(20).ToArray()
            Assert.Equal(names, RowIds(html))
            ' The header link of the sorted column now offers the opposite direction.
            Assert.Contains("ew_Sort(event,'Agentslist.aspx?order=AgentName_Unused&ordertype=ASC',1);", html)
            Assert.Contains("sortdown.gif", html)
            ' The sort is kept as well: the plain URL still returns the descending order.
            Assert.Equal(names, RowIds(Page(c, "admin/Agentslist.aspx")))
            Assert.Equal(Enumerable.Range(1, 20).ToArray(), RowIds(Page(c, "admin/Agentslist.aspx?cmd=resetsort")))
            ' The print view shows all 25 rows in spite of the 20-row page size. It has no pager,
            ' no row links and no script.
            Dim print = Page(c, "admin/Agentslist.aspx?export=print")
            Assert.Equal(25, RowIds(print).Length)
            Assert.DoesNotContain("ewpagerform", print)
            Assert.DoesNotContain("ewRowLink", print)
            Assert.DoesNotContain("site.js", print)
        End Using
    End Sub

    <Fact>
    Public Sub ViewAgentShowsFieldsLookupsAndLinks()
        Using c = Site.SignedIn("admin")
            Dim html = Page(c, "admin/Agentsview.aspx?AgentID=1")
            For Each v In {"Nile Star Travel", "Egypt", "+20 2 444 2001", "+20 2 555 1001", "1601", "booking@nilestartravel.example", "Nile Star Travel Bookings", "Administrator", "Staff Member", "2023/02/02 09:01:00", "2024/02/03 10:01:00"}
                Assert.Contains(v, html)
            Next
            Assert.Contains("<a href=""mailto:info@nilestartravel.example"" target=""_blank"">", html)
            Assert.Contains("<a href=""http://www.nilestartravel.example"" target=""_blank"">", html)
            Assert.Contains("href=""Agentsedit.aspx?AgentID=1""", html)
            ' an unknown or missing key goes back to the list, which shows the message once
            For Each url In {"admin/Agentsview.aspx?AgentID=9999", "admin/Agentsview.aspx"}
                ' An ID with no row and a missing ID both redirect to the list.
                Dim r = SiteFixture.Fetch(c, url)
                Assert.Equal(HttpStatusCode.Redirect, r.StatusCode)
                Assert.EndsWith("Agentslist.aspx", r.Headers.Location.ToString())
            Next
            ' Two failed views leave one message, and the next list shows it exactly once.
            Assert.Equal(1, Regex.Matches(Page(c, "admin/Agentslist.aspx"), "No records found").Count)
            ' Showing the message clears it, so a second load has none.
            Assert.DoesNotContain("No records found", Page(c, "admin/Agentslist.aspx"))
        End Using
    End Sub
End Class
