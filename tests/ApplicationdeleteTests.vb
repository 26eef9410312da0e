Imports Xunit

<Collection("Site")>
Public Class ApplicationdeleteTests
    Private ReadOnly Site As SiteFixture

    Public Sub New(site As SiteFixture)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub DeletesTheChosenApplications()
        ' rows of its own, so that the sample rows stay for the other pages' tests
        Site.Query("INSERT INTO [Application] ([ApplicationID], [ApplicationName], [Show_About], [ViewsAR]) VALUES (901, 'Del One', 1, 7), (902, 'Del Two', 0, 8)")
        Using c = Site.SignedIn("admin")
            ' Repeating key_m chooses several rows. The confirmation page lists both and carries
            ' each key in a hidden field for the delete post.
            Dim page = SiteFixture.Text(SiteFixture.Fetch(c, "admin/Applicationdelete.aspx?key_m=901&key_m=902"))
            Assert.Contains("Del One", page)
            Assert.Contains("Del Two", page)
            Assert.Contains("name=""key_m"" id=""key_m"" value=""902""", page)
            ' The post repeats the same keys with a_delete=D; the rows are deleted and the site
            ' redirects to the list.
            Dim r = SiteFixture.Fetch(c, "admin/Applicationdelete.aspx", "t", "Application", "a_delete", "D", "key_m", "901", "key_m", "902")
            Assert.Equal(302, CInt(r.StatusCode))
            Assert.EndsWith("Applicationlist.aspx", r.Headers.Location.ToString())
        End Using
        Assert.Empty(Site.Query("SELECT 1 FROM [Application] WHERE [ApplicationID] IN (901, 902)"))
        ' Sample row 2 is still there, so only the chosen keys were deleted.
        Assert.NotEmpty(Site.Query("SELECT 1 FROM [Application] WHERE [ApplicationID] = 2"))
    End Sub

    <Fact>
    Public Sub NoValidKeyGoesBackToTheList()
        Using c = Site.SignedIn("admin")
            ' An empty query, a key that is not a number and an unknown key all go back to the
            ' list.
            For Each q In {"", "?ApplicationID=abc", "?ApplicationID=99999"}
                Dim r = SiteFixture.Fetch(c, "admin/Applicationdelete.aspx" & q)
                Assert.Equal(302, CInt(r.StatusCode))
                Assert.EndsWith("Applicationlist.aspx", r.Headers.Location.ToString())
            Next
        End Using
    End Sub
End Class
