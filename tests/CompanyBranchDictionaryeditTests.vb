Imports System.Net.Http
Imports Xunit

<Collection("Site")>
Public Class CompanyBranchDictionaryeditTests
    Private ReadOnly Site As SiteFixture
    Private Const Page As String = "admin/CompanyBranchDictionaryedit.aspx"

    Public Sub New(site As SiteFixture)
        Me.Site = site
    End Sub

    ''' <summary>
    ''' Posts the edit form with action U. The branch is always 2; the key, language, name and
    ''' address vary with each call.
    ''' </summary>
    Private Function Post(c As HttpClient, id As String, lang As String, name As String, address As String) As HttpResponseMessage
        Return SiteFixture.Fetch(c, Page, "t", "CompanyBranchDictionary", "a_edit", "U", "x_DictionaryID", id, "x_BranchID", "2",
                                 "x_LanguageID", lang, "x_zName", name, "x_Address", address)
    End Function

    <Fact>
    Public Sub EditAndSave()
        Using c = Site.SignedIn("admin")
            Dim html = SiteFixture.Text(SiteFixture.Fetch(c, Page & "?DictionaryID=3"))
            ' Before the edit, row 3 has option value 2 selected.
            Assert.Contains("<option value=""2"" selected=""selected"">", html)
            Assert.Contains(">Dubai Branch</textarea>", html)
            Dim r = Post(c, "3", "1", "Dubai Office", "1 Marina Walk")
            Assert.Equal(302, CInt(r.StatusCode))
            Assert.EndsWith("CompanyBranchDictionarylist.aspx", r.Headers.Location.ToString())
            Dim row = Site.Query("SELECT [BranchID], [LanguageID], [Name], [Address] FROM [CompanyBranchDictionary] WHERE [DictionaryID] = 3")(0)
            ' SQLite returns integer columns as Long, so the expected row uses 2L and 1L.
            Assert.Equal(New Object() {2L, 1L, "Dubai Office", "1 Marina Walk"}, row)
            html = SiteFixture.Text(SiteFixture.Fetch(c, Page & "?DictionaryID=3"))
            ' The success message is carried to the next page the session loads.
            Assert.Contains("Update succeeded", html)
            Assert.Contains("<option value=""1"" selected=""selected"">", html)
            Assert.Contains(">Dubai Office</textarea>", html)
        End Using
    End Sub

    <Fact>
    Public Sub RequiredFieldMissingSavesNothing()
        Using c = Site.SignedIn("admin")
            ' An empty address fails the required check. The "&" in the name shows, on the
            ' redisplayed form, that posted values are HTML-encoded.
            Dim r = Post(c, "1", "2", "Kept & more", "")
            ' A failed check shows the form again with status 200 instead of redirecting.
            Assert.Equal(200, CInt(r.StatusCode))
            Dim html = SiteFixture.Text(r)
            Assert.Contains("<p class=""ewErrorMessage"">Please enter required field - Address</p>", html)
            Assert.Contains(">Kept &amp; more</textarea>", html)
            Assert.Contains("<option value=""2"" selected=""selected"">", html)
            ' Row 1 in the db still has its old name.
            Assert.Equal(Of Object)("Cairo Branch (AR)", Site.Query("SELECT [Name] FROM [CompanyBranchDictionary] WHERE [DictionaryID] = 1")(0)(0))
        End Using
    End Sub

    <Fact>
    Public Sub UnknownKeyReturnsWithNoRecordMessage()
        Using c = Site.SignedIn("admin")
            Dim r = SiteFixture.Fetch(c, Page & "?DictionaryID=999")
            Assert.Equal(302, CInt(r.StatusCode))
            Assert.EndsWith("CompanyBranchDictionarylist.aspx", r.Headers.Location.ToString())
            ' The no-record message from the failed fetch appears on the next page loaded, even on
            ' the edit form of another row.
            Assert.Contains("No records found", SiteFixture.Text(SiteFixture.Fetch(c, Page & "?DictionaryID=2")))
        End Using
    End Sub
End Class
