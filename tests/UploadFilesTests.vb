Imports System.IO
Imports Xunit

<Collection("Site")>
Public Class UploadFilesTests
    Private ReadOnly Site As SiteFixture

    Public Sub New(site As SiteFixture)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub ViewShowsFileLinkTitleUsersAndDates()
        Using c = Site.SignedIn("admin")
            Dim html = SiteFixture.Text(SiteFixture.Fetch(c, "admin/UploadFilesview.aspx?UploadFileID=2"))
            ' The file links to a root-relative path under /admin/uploads.
            Assert.Contains("<a href=""/admin/uploads/sample2.txt"">sample2.txt</a>", html)
            Assert.Contains("<div>Visa requirements</div>", html)
            Assert.Contains("<div>Administrator</div>", html)
            Assert.Contains("<div>Staff Member</div>", html)
            Assert.Contains("<div>2024/03/06 09:45:00</div>", html)
            Assert.Contains("href=""UploadFilesdelete.aspx?UploadFileID=2""", html)
            ' The linked file is served, and its content is its title's text.
            Assert.Equal("Visa requirements", SiteFixture.Text(SiteFixture.Fetch(c, "admin/uploads/sample2.txt")).Trim())
            ' The print view keeps the file link but drops the Back to List link.
            Dim print = SiteFixture.Text(SiteFixture.Fetch(c, "admin/UploadFilesview.aspx?UploadFileID=2&export=print"))
            Assert.Contains("sample2.txt</a>", print)
            Assert.DoesNotContain("Back to List", print)
            ' a file name with a character that has a meaning in URLs still links to its file
            Dim priceFile = Path.Combine(Site.Root, "src", "admin", "uploads", "Price list #2.txt")
            ' The file goes into the upload folder under the repository, which the running site
            ' serves.
            File.WriteAllText(priceFile, "prices")
            Try
                Site.Query("INSERT INTO UploadFiles (UploadFileID, Upload, Title) VALUES (95, 'Price list #2.txt', 'Prices')")
                html = SiteFixture.Text(SiteFixture.Fetch(c, "admin/UploadFilesview.aspx?UploadFileID=95"))
                ' The test fetches the href as written in the page. A raw "#" would make
                ' HttpClient treat the rest as a fragment and request another path.
                Dim href = Text.RegularExpressions.Regex.Match(html, "href=""(/admin/uploads/[^""]*)""").Groups(1).Value
                Assert.Equal("prices", SiteFixture.Text(SiteFixture.Fetch(c, href)))
            Finally
                ' Runs even when an assert fails; row 95 stays in the db.
                File.Delete(priceFile)
            End Try
            ' an unknown key: back to the list, with the no-record message on the next page
            Dim r = SiteFixture.Fetch(c, "admin/UploadFilesview.aspx?UploadFileID=999")
            ' An unknown key redirects to the upload list.
            Assert.EndsWith("/admin/UploadFileslist.aspx", r.Headers.Location.ToString())
            Assert.Contains("No records found", SiteFixture.Text(SiteFixture.Fetch(c, "admin/UploadFilesview.aspx?UploadFileID=1")))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteConfirmsThenRemovesRowsAndFiles()
        ' rows and files of this test only, so the sample files stay
        Dim names = {$"t{Guid.NewGuid():N}a.txt", $"t{Guid.NewGuid():N}b.txt"}
        ' New GUID names keep these files apart from the sample uploads.
        Dim files = names.Select(Function(n) Path.Combine(Site.Root, "src", "admin", "uploads", n)).ToArray()
        Try
            For i = 0 To 1
                File.WriteAllText(files(i), "x")
                ' Rows 901 and 902, titled "Del 0" and "Del 1", added by user 1.
                Site.Query("INSERT INTO UploadFiles (UploadFileID, Upload, Title, UserID_Add) VALUES (@p0, @p1, @p2, 1)", 901 + i, names(i), "Del " & i)
            Next
            Using c = Site.SignedIn("admin")
                ' The confirmation page shows each chosen row's link and title, with each key in a
                ' hidden field.
                Dim html = SiteFixture.Text(SiteFixture.Fetch(c, "admin/UploadFilesdelete.aspx?key_m=901&key_m=902"))
                Assert.Contains($"<a href=""/admin/uploads/{names(1)}"">{names(1)}</a>", html)
                Assert.Contains("<div>Del 0</div>", html)
                Assert.Contains("name=""key_m"" id=""key_m"" value=""902""", html)
                Dim r = SiteFixture.Fetch(c, "admin/UploadFilesdelete.aspx", "t", "UploadFiles", "a_delete", "D", "key_m", "901", "key_m", "902")
                Assert.EndsWith("/admin/UploadFileslist.aspx", r.Headers.Location.ToString())
                Assert.Empty(Site.Query("SELECT 1 FROM UploadFiles WHERE UploadFileID IN (901, 902)"))
                ' The delete removes the uploaded files along with the rows.
                Assert.False(File.Exists(files(0)) OrElse File.Exists(files(1)))
                ' Sample row 3 is still there.
                Assert.Single(Site.Query("SELECT 1 FROM UploadFiles WHERE UploadFileID = 3"))
                ' The success message shows on the next page loaded, here a view page.
                Assert.Contains("Delete succeeded", SiteFixture.Text(SiteFixture.Fetch(c, "admin/UploadFilesview.aspx?UploadFileID=1")))
            End Using
        Finally
            ' Clean-up for a run that failed before the delete. File.Delete does not throw when
            ' the file is already gone.
            For Each f In files
                File.Delete(f)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub DeleteWithNoKeyReturnsToListAndNeedsTheRight()
        Using c = Site.SignedIn("admin")
            Dim r = SiteFixture.Fetch(c, "admin/UploadFilesdelete.aspx")
            Assert.EndsWith("/admin/UploadFileslist.aspx", r.Headers.Location.ToString())
        End Using
        Using c = Site.SignedIn("staff")
            ' Staff may not delete, so even with a valid key it is sent to sign-in.
            Dim r = SiteFixture.Fetch(c, "admin/UploadFilesdelete.aspx?UploadFileID=1")
            Assert.EndsWith("/admin/login.aspx", r.Headers.Location.ToString())
        End Using
    End Sub
End Class
