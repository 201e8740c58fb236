Imports Xunit

<Collection("Site")>
Public Class CompanyBranchContactDictionaryDeleteTests
    Private ReadOnly m_Site As Site

    Public Sub New(ByVal site As Site)
        m_Site = site
    End Sub

    <Fact>
    Public Sub ListsTheRecordsWithShowAndDeletesThem()
        Dim b As Browser = m_Site.NewBrowser()
        b.SignIn("admin", "master")
        Dim r As Browser.Answer = b.GetPage("CompanyBranchContactDictionarydelete.aspx?key_m=1&key_m=2")
        Assert.Equal(200, r.Status)
        Assert.Contains("<div>Head Office Phone (Arabic)</div>", r.Body)
        Assert.Contains("<div>Arabic</div>", r.Body)
        Assert.Contains("<input type=""checkbox"" value=""1"" checked", r.Body)
        Assert.Contains("<input type=""checkbox"" value=""0"" onclick", r.Body)

        r = b.Post("CompanyBranchContactDictionarydelete.aspx", "a_delete", "D", "key_m", "1", "key_m", "2")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/CompanyBranchContactDictionarylist.aspx", r.Location)
        Assert.Equal(2L, CLng(m_Site.Scalar("SELECT COUNT(*) FROM CompanyBranchContactDictionary")))
        Assert.Equal(302, b.GetPage("CompanyBranchContactDictionarydelete.aspx?DictionaryID=1").Status)
    End Sub
End Class
