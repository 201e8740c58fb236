Imports Xunit

<Collection("Site")>
Public Class CityDictionaryDeleteTests
    Private ReadOnly m_Site As Site

    Public Sub New(ByVal site As Site)
        m_Site = site
    End Sub

    ''' <summary>
    ''' Counts CityDictionary rows whose DictionaryID is in a comma-separated list, so "4, 5"
    ''' becomes IN (4, 5); it reads the site's data file directly rather than going through any
    ''' page.
    ''' </summary>
    Private Function Count(ByVal keys As String) As Long
        Return CLng(m_Site.Scalar("SELECT COUNT(*) FROM CityDictionary WHERE DictionaryID IN (" & keys & ")"))
    End Function

    <Fact>
    Public Sub ListsTheRecordsAndDeletesThemInOneGo()
        Dim b As Browser = m_Site.NewBrowser()
        b.SignIn("admin", "master")
        ' Two key_m values in one query string select two records at once for the confirmation
        ' page.
        Dim r As Browser.Answer = b.GetPage("CityDictionarydelete.aspx?key_m=4&key_m=5")
        Assert.Equal(200, r.Status)
        Assert.Contains("<div>Dubai</div>", r.Body)
        Assert.Contains("<div>9</div>", r.Body) ' a language ID with no Language row stays as it is
        Assert.Contains("<div>Site Administrator</div>", r.Body)
        Assert.Contains("<div>Read Only Viewer</div>", r.Body)
        Assert.Contains("<div>12/01/2024 08:15:00</div>", r.Body)
        Assert.Contains("<div>&nbsp;</div>", r.Body) ' Istanbul was never edited
        ' Each selected key is written back as a key_m field, so the confirming post names the
        ' same records that were shown.
        Assert.Contains("name=""key_m"" id=""key_m"" value=""5""", r.Body)

        ' The confirming post sends a_delete=D with the same keys, and the redirect to the list
        ' marks success.
        r = b.Post("CityDictionarydelete.aspx", "t", "CityDictionary", "a_delete", "D", "key_m", "4", "key_m", "5")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/CityDictionarylist.aspx", r.Location)
        ' Both selected rows are gone, while rows 1 to 3 are untouched.
        Assert.Equal(0, Count("4, 5"))
        Assert.Equal(3, Count("1, 2, 3"))
        ' The success message waits in session for the next page that shows messages
        Assert.Contains("<p class=""ewSuccessMessage"">Delete succeeded</p>", b.GetPage("CityDictionarydelete.aspx?DictionaryID=3").Body)
    End Sub

    ''' <summary>
    ''' Deleting rows 1 and 3 together fails on row 3, and row 1 must survive too, so the whole
    ''' selection is deleted as one unit or not at all.
    ''' </summary>
    <Fact>
    Public Sub ARowThatCannotGoKeepsTheWholeSelection()
        ' Paris cannot be deleted, as if another table referred to it
        m_Site.Scalar("CREATE TRIGGER ParisInUse BEFORE DELETE ON CityDictionary WHEN OLD.DictionaryID = 3 BEGIN SELECT RAISE(ABORT, 'Paris is in use'); END")
        ' The trigger is dropped in Finally so that a failed assertion does not leave it in the
        ' shared data file to break later tests.
        Try
            Dim b As Browser = m_Site.NewBrowser()
            b.SignIn("admin", "master")
            Dim r As Browser.Answer = b.Post("CityDictionarydelete.aspx", "a_delete", "D", "key_m", "1", "key_m", "3")
            ' A failed delete stays on the page with status 200 and shows the database's message
            ' instead of redirecting.
            Assert.Equal(200, r.Status)
            Assert.Contains("Paris is in use", r.Body)
            ' After the failure the page lists the selection again.
            Assert.Contains("<div>Cairo</div>", r.Body)
            ' The next delete on the site is its own whole
            r = b.Post("CityDictionarydelete.aspx", "a_delete", "D", "key_m", "3")
            Assert.Contains("Paris is in use", r.Body)
        Finally
            m_Site.Scalar("DROP TRIGGER ParisInUse")
        End Try
        ' With the trigger gone, rows 1, 2 and 3 are all still present, so the failed delete also
        ' kept row 1.
        Assert.Equal(3, Count("1, 2, 3"))
    End Sub

    <Fact>
    Public Sub UserWithoutDeleteRightGoesToTheList()
        Dim b As Browser = m_Site.NewBrowser()
        b.SignIn("viewer", "viewer")
        ' A signed-in viewer who posts a delete is sent to the list and the row stays.
        Dim r As Browser.Answer = b.Post("CityDictionarydelete.aspx", "a_delete", "D", "key_m", "1")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/CityDictionarylist.aspx", r.Location)
        Assert.Equal(1, Count("1"))
    End Sub

    ''' <summary>
    ''' None of these URLs gives a usable key: there is no key, a key that is not a plain number, or
    ''' a key with no row. Both showing and posting must redirect without deleting.
    ''' </summary>
    <Theory>
    <InlineData("CityDictionarydelete.aspx")>
    <InlineData("CityDictionarydelete.aspx?DictionaryID=1%20OR%201=1")>
    <InlineData("CityDictionarydelete.aspx?DictionaryID=999")>
    Public Sub NoUsableKeyGoesToTheListWithoutDeleting(ByVal url As String)
        Dim b As Browser = m_Site.NewBrowser()
        b.SignIn("admin", "master")
        Dim r As Browser.Answer = b.GetPage(url)
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/CityDictionarylist.aspx", r.Location)
        ' Posting a_delete with no key_m at all still deletes nothing.
        r = b.Post(url, "a_delete", "D")
        Assert.Equal(302, r.Status)
        Assert.Equal(3, Count("1, 2, 3"))
    End Sub
End Class
