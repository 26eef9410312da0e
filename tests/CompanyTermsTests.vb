Imports System.Net.Http
Imports Xunit

<Collection("Site")>
Public Class CompanyTermsTests
    Private ReadOnly Site As SiteFixture
    Private Const List As String = "admin/CompanyTermslist.aspx"
    Private Const Edit As String = "admin/CompanyTermsedit.aspx?CompanyTermsID="
    ''' <summary>
    ''' Added to the edit URL, this shows the dictionary rows as a grid inside the form.
    ''' </summary>
    Private Const Grid As String = "&showdetail=CompanyTermsDictionary"

    Public Sub New(site As SiteFixture)
        Me.Site = site
    End Sub

    ' Terms of this test's own (company 2, application 3) with an Arabic and an English row
    Private Sub AddTerms(id As Integer)
        ' Company 2, the name 'Terms ' joined to the ID with SQLite's || operator, and
        ' ApplicationIDs as the text '3'. Each test passes its own ID so the tests do not share
        ' rows.
        Site.Query("INSERT INTO [CompanyTerms] VALUES (@p0, 2, 'Terms ' || @p0, '3')", id)
        ' Dictionary IDs are id*10+1 (language 1, 'AR') and id*10+2 (language 2, 'EN'); for 41
        ' that gives 411 and 412.
        Site.Query("INSERT INTO [CompanyTermsDictionary] VALUES (@p0 * 10 + 1, @p0, 1, 'AR'), (@p0 * 10 + 2, @p0, 2, 'EN')", id)
    End Sub

    ''' <summary>
    ''' Always posts company 1, the given name and two grid rows with key_count 2, whose keys match
    ''' the ones AddTerms makes. Application checkboxes are sent only when they are in more.
    ''' </summary>
    Private Function Post(c As HttpClient, url As String, id As Integer, name As String, ParamArray more() As String) As HttpResponseMessage
        Dim form = New String() {"t", "CompanyTerms", "a_edit", "U", "x_CompanyTermsID", id.ToString(), "x_CompanyID", "1", "x_Name_Unused", name,
            "key_count", "2", "x1_CompanyTermsDictionaryID", (id * 10 + 1).ToString(), "x1_Terms", "AR new", "x2_CompanyTermsDictionaryID", (id * 10 + 2).ToString(), "x2_Terms", "EN <new>"}
        Return SiteFixture.Fetch(c, url, form.Concat(more).ToArray())
    End Function

    Private Function Dictionary(id As Integer) As Object
        ' Sorted by language, so the Arabic row (1) comes before the English row (2).
        Return Site.Query("SELECT [Terms] FROM [CompanyTermsDictionary] WHERE [CompanyTermsID] = @p0 ORDER BY [LanguageID]", id).Select(Function(r) r(0)).ToArray()
    End Function

    <Fact>
    Public Sub ListShowsRowsAndSecondPage()
        Using c = Site.SignedIn("admin")
            Dim html = SiteFixture.Text(SiteFixture.Fetch(c, List))
            Assert.Contains("<div>Travel Group Holding</div>", html)
            Assert.Contains("<div>General Terms</div>", html)
            Assert.Contains("href=""CompanyTermsedit.aspx?CompanyTermsID=1"">Edit</a>", html)
            Assert.Contains("href=""CompanyTermsadd.aspx"">Add</a>", html)
            ' Sets one record per page. The setting is kept, so start=2 then shows only the second
            ' record.
            SiteFixture.Fetch(c, List & "?RecPerPage=1")
            html = SiteFixture.Text(SiteFixture.Fetch(c, List & "?start=2"))
            Assert.Contains("<div>Sky Line Travel Company</div>", html)
            Assert.Contains("<div>Booking Terms</div>", html)
            Assert.DoesNotContain("General Terms", html)
            Assert.Contains("Records&nbsp;2&nbsp;to&nbsp;2&nbsp;of", html)
        End Using
        ' a user level with the add right, not the administrator's: the rights are read while the
        ' list's rows are open
        Site.Query("INSERT INTO [UserLevelPermissions] VALUES (3, 'CompanyTerms', 31), (3, 'CompanyTermsDictionary', 1)")
        ' The user signs in at level 3, the level given rights just above.
        Site.Query("INSERT INTO [Users] ([UserID], [UserName], [Password], [FullName], [UserLevelID]) VALUES (91, 'editor', 'editor', 'Editor', 3)")
        Using c = Site.SignedIn("editor")
            ' For this level the add link opens the add form with the dictionary grid.
            Assert.Contains("href=""CompanyTermsadd.aspx?showdetail=CompanyTermsDictionary""", SiteFixture.Text(SiteFixture.Fetch(c, List)))
        End Using
    End Sub

    <Fact>
    Public Sub WithoutRightGoesToSignIn()
        Site.Query("INSERT INTO [Users] ([UserID], [UserName], [Password], [FullName], [UserLevelID]) VALUES (90, 'guest', 'guest', 'Guest', 2)")
        Using c = Site.SignedIn("guest"), s = Site.SignedIn("staff")
            ' The guest is sent to sign-in, while staff may see the list but is sent to sign-in
            ' from the edit page.
            Assert.EndsWith("login.aspx", SiteFixture.Fetch(c, List).Headers.Location.ToString())
            Assert.Contains("<div>General Terms</div>", SiteFixture.Text(SiteFixture.Fetch(s, List)))
            Assert.EndsWith("login.aspx", SiteFixture.Fetch(s, Edit & "1").Headers.Location.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub EditWithoutGrid()
        AddTerms(41)
        Using c = Site.SignedIn("admin")
            Dim html = SiteFixture.Text(SiteFixture.Fetch(c, Edit & "41"))
            Assert.Contains("<option value=""2"" selected=""selected"">", html)
            ' The stored '3' shows up as the third application's ticked checkbox.
            Assert.Contains("value=""3"" checked=""checked"" />Tours App", html)
            Assert.Contains("value=""Terms 41""", html)
            ' Without showdetail in the URL the form has no grid fields.
            Assert.DoesNotContain("x1_Terms", html)
            ' The post still carries the grid fields, but without the grid in the URL they are not
            ' saved. The two ticked applications are stored as "1,2".
            Dim r = Post(c, Edit & "41", 41, "Renamed", "x_ApplicationIDs", "1", "x_ApplicationIDs", "2")
            Assert.EndsWith("CompanyTermslist.aspx", r.Headers.Location.ToString())
            Assert.Equal(New Object() {1L, "Renamed", "1,2"}, Site.Query("SELECT [CompanyID], [Name_Unused], [ApplicationIDs] FROM [CompanyTerms] WHERE [CompanyTermsID] = 41")(0))
            Assert.Equal(New Object() {"AR", "EN"}, Dictionary(41))
            ' Following the redirect to the list shows the success message.
            Assert.Contains("Update succeeded", SiteFixture.Text(SiteFixture.Follow(c, r)))
        End Using
    End Sub

    <Fact>
    Public Sub EditWithGrid()
        AddTerms(42)
        Using c = Site.SignedIn("admin")
            Dim html = SiteFixture.Text(SiteFixture.Fetch(c, Edit & "42" & Grid))
            Assert.Contains("<div>Arabic</div>", html)
            ' The English row is the second grid row, with its text in the textarea.
            Assert.Contains("name=""x2_Terms"" id=""x2_Terms"" cols=""35"" rows=""4"">EN</textarea>", html)
            Dim r = Post(c, Edit & "42" & Grid, 42, "With grid", "x_ApplicationIDs", "3")
            Assert.EndsWith("CompanyTermslist.aspx", r.Headers.Location.ToString())
            Assert.Equal(New Object() {1L, "With grid", "3"}, Site.Query("SELECT [CompanyID], [Name_Unused], [ApplicationIDs] FROM [CompanyTerms] WHERE [CompanyTermsID] = 42")(0))
            ' With the grid in the URL the posted rows are saved, and "EN <new>" is stored as raw
            ' text.
            Assert.Equal(New Object() {"AR new", "EN <new>"}, Dictionary(42))
        End Using
    End Sub

    <Fact>
    Public Sub FailedCheckShowsPostedValuesAndSavesNothing()
        AddTerms(43)
        Using c = Site.SignedIn("admin")
            ' An empty name and no ticked application fail two checks at once. Both messages
            ' appear in one block, joined by <br />.
            Dim r = Post(c, Edit & "43" & Grid, 43, "")
            Assert.Equal(200, CInt(r.StatusCode))
            Dim html = SiteFixture.Text(r)
            Assert.Contains("<p class=""ewErrorMessage"">Please enter required field - Name<br />Please enter required field - Applications</p>", html)
            ' The form shows the posted company 1, not the stored 2.
            Assert.Contains("<option value=""1"" selected=""selected"">", html)
            Assert.Contains(">EN &lt;new&gt;</textarea>", html)
            Assert.Equal(Of Object)("Terms 43", Site.Query("SELECT [Name_Unused] FROM [CompanyTerms] WHERE [CompanyTermsID] = 43")(0)(0))
            ' Neither the terms row nor its dictionary rows changed.
            Assert.Equal(New Object() {"AR", "EN"}, Dictionary(43))
        End Using
    End Sub
End Class
