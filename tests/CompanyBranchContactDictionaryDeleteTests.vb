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
        ' Two key_m values select two records for confirmation.
        Dim r As Browser.Answer = b.GetPage("CompanyBranchContactDictionarydelete.aspx?key_m=1&key_m=2")
        Assert.Equal(200, r.Status)
        Assert.Contains("<div>Head Office Phone (Arabic)</div>", r.Body)
        Assert.Contains("<div>Arabic</div>", r.Body)
        ' Boolean columns are shown as checkboxes: checked for 1 and unchecked for 0.
        Assert.Contains("<input type=""checkbox"" value=""1"" checked", r.Body)
        Assert.Contains("<input type=""checkbox"" value=""0"" onclick", r.Body)

        r = b.Post("CompanyBranchContactDictionarydelete.aspx", "a_delete", "D", "key_m", "1", "key_m", "2")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/CompanyBranchContactDictionarylist.aspx", r.Location)
        ' Only two rows remain in the whole table.
        Assert.Equal(2L, CLng(m_Site.Scalar("SELECT COUNT(*) FROM CompanyBranchContactDictionary")))
        ' Showing the page for a deleted key now redirects, because no record is found.
        Assert.Equal(302, b.GetPage("CompanyBranchContactDictionarydelete.aspx?DictionaryID=1").Status)
    End Sub

    <Fact>
    Public Sub ARowThatCannotGoKeepsTheWholeSelection()
        ' The trigger makes any delete of row 4 abort with its own message.
        m_Site.Scalar("CREATE TRIGGER AddressInUse BEFORE DELETE ON CompanyBranchContactDictionary WHEN OLD.DictionaryID = 4 BEGIN SELECT RAISE(ABORT, 'The address is in use'); END")
        Try
            Dim b As Browser = m_Site.NewBrowser()
            b.SignIn("admin", "master")
            ' Rows 3 and 4 go in one delete, and row 4 aborts it.
            Dim r As Browser.Answer = b.Post("CompanyBranchContactDictionarydelete.aspx", "a_delete", "D", "key_m", "3", "key_m", "4")
            Assert.Contains("The address is in use", r.Body)
            Assert.Contains("<div>Branch Email</div>", r.Body)
        Finally
            ' The trigger is dropped in Finally so that the shared data file is left without it.
            m_Site.Scalar("DROP TRIGGER AddressInUse")
        End Try
        ' Both rows remain, so the delete of row 3 was undone along with the failed one.
        Assert.Equal(2L, CLng(m_Site.Scalar("SELECT COUNT(*) FROM CompanyBranchContactDictionary WHERE DictionaryID IN (3, 4)")))
    End Sub
End Class
