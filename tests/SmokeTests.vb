Imports Xunit

<Collection("Site")>
Public Class SmokeTests
    Private ReadOnly Site As SiteFixture

    Public Sub New(site As SiteFixture)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub LoginPageAnswers()
        Using c = Site.NewClient()
            Assert.Equal(200, CInt(SiteFixture.Fetch(c, "admin/login.aspx").StatusCode))
        End Using
    End Sub
End Class
