Imports Xunit

<Collection("Site")>
Public Class CompanyAboutDictionaryAddTests
    Private ReadOnly m_Site As Site

    Public Sub New(ByVal site As Site)
        m_Site = site
    End Sub

    ' The form as the browser submits it: by GET, with the button and the x_ fields
    Private Shared Function Submit(ByVal b As Browser, ByVal aboutID As String, ByVal languageID As String, ByVal title As String, ByVal description As String) As Browser.Answer
        ' The add form is submitted by GET, so the fields go in the query string. Title and
        ' description are escaped, while the two IDs go in as given, so an empty ID is sent as an
        ' empty value.
        Return b.GetPage("Company_AboutDictionaryadd.aspx?t=Company_AboutDictionary&x_AboutID=" & aboutID & "&x_LanguageID=" & languageID &
            "&x_Title=" & Uri.EscapeDataString(title) & "&x_Description=" & Uri.EscapeDataString(description) & "&btnAction=+Add+")
    End Function

    ''' <summary>
    ''' Counts rows that match a raw SQL condition on Company_AboutDictionary, read straight from
    ''' the data file.
    ''' </summary>
    Private Function Count(ByVal where As String) As Long
        Return CLng(m_Site.Scalar("SELECT COUNT(*) FROM Company_AboutDictionary WHERE " & where))
    End Function

    <Fact>
    Public Sub AddStoresRowAndReturnsToList()
        Dim b As Browser = m_Site.NewBrowser()
        b.SignIn("admin", "master")
        Dim r As Browser.Answer = b.GetPage("Company_AboutDictionaryadd.aspx")
        Assert.Equal(200, r.Status)
        ' Lookup lists render as options whose text follows a line break after the opening tag.
        Assert.Contains("<option value=""3"">" & vbCrLf & "Our History", r.Body)
        Assert.Contains("<option value=""2"">" & vbCrLf & "Arabic", r.Body)
        ' The description field is turned into an editor by a script call on the add form's field.
        Assert.Contains("ew_CreateEditor(""Company_AboutDictionary_add"", ""x_Description"", 35, 4);", r.Body)

        ' The description holds markup and an ampersand, which shows that it is stored exactly as
        ' typed and not encoded.
        r = Submit(b, "3", "2", "Our story", "<p>Since <b>1995</b> & more</p>")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/Company_AboutDictionarylist.aspx", r.Location)
        ' Joining the three columns with bars checks them all in one query; the row is found by
        ' its title.
        Assert.Equal("3|2|<p>Since <b>1995</b> & more</p>",
            CStr(m_Site.Scalar("SELECT AboutID || '|' || LanguageID || '|' || Description FROM Company_AboutDictionary WHERE Title = 'Our story'")))
        ' An empty AboutID is stored as NULL
        Assert.Equal(302, Submit(b, "", "1", "No about", "").Status)
        ' The empty description is stored as NULL as well.
        Assert.Equal(1L, Count("Title = 'No about' AND AboutID IS NULL AND Description IS NULL"))
    End Sub

    <Fact>
    Public Sub FailedInsertShowsMessageAndKeepsValues()
        Dim b As Browser = m_Site.NewBrowser()
        b.SignIn("admin", "master")
        ' An empty title makes the insert fail in the database, and the reply is the form again
        ' with status 200.
        Dim r As Browser.Answer = Submit(b, "1", "3", "", "<i>kept</i> ""failed""")
        Assert.Equal(200, r.Status)
        ' The database's message
        Assert.Matches("<p class=""ewErrorMessage"">[^<]*Title", r.Body)
        ' Both chosen options stay selected: AboutID 1 and LanguageID 3.
        Assert.Contains("<option value=""1"" selected=""selected"">", r.Body)
        Assert.Contains("<option value=""3"" selected=""selected"">", r.Body)
        ' The description comes back HTML-encoded inside the textarea.
        Assert.Contains(">&lt;i&gt;kept&lt;/i&gt; &quot;failed&quot;</textarea>", r.Body)
        Assert.Equal(0L, Count("Description LIKE '%kept%'"))

        ' A typed title comes back encoded in the text box
        r = Submit(b, "1", "", "a""b<c", "")
        Assert.Equal(200, r.Status)
        ' The quote and the less-than sign come back as &quot; and &lt; in the value attribute.
        Assert.Contains("id=""x_Title"" size=""30"" maxlength=""500"" value=""a&quot;b&lt;c""", r.Body)
        ' An empty LanguageID makes this insert fail too, so no row with that title exists.
        Assert.Equal(0L, Count("Title = 'a""b<c'"))
    End Sub

    <Fact>
    Public Sub MasterRecordFixesAboutID()
        Dim b As Browser = m_Site.NewBrowser()
        b.SignIn("admin", "master")
        ' Opening the form under the Company_About master record with AboutID 2 fixes AboutID: it
        ' is shown as text plus a hidden field, not as a list.
        Dim r As Browser.Answer = b.GetPage("Company_AboutDictionaryadd.aspx?showmaster=Company_About&AboutID=2")
        Assert.Equal(200, r.Status)
        Assert.Contains("<div>Our Mission</div>" & vbCrLf & "<input type=""hidden"" id=""x_AboutID"" name=""x_AboutID"" value=""2"">", r.Body)
        Assert.DoesNotContain("<select id=""x_AboutID""", r.Body)
        ' A master key that is not a number is not used
        r = b.GetPage("Company_AboutDictionaryadd.aspx?showmaster=Company_About&AboutID=" & Uri.EscapeDataString("2 OR 1=1"))
        ' The list comes back because the master key was ignored.
        Assert.Contains("<select id=""x_AboutID""", r.Body)
    End Sub

    <Theory>
    <InlineData("viewer", "/Admin/Company_AboutDictionarylist.aspx")>
    <InlineData("", "/Admin/login.aspx")>
    Public Sub WithoutAddRightNothingIsAdded(ByVal user As String, ByVal location As String)
        Dim b As Browser = m_Site.NewBrowser()
        ' In these tests a user signs in with the user name as the password.
        If user <> "" Then b.SignIn(user, user)
        Dim r As Browser.Answer = Submit(b, "1", "1", "Refused " & user, "")
        Assert.Equal(302, r.Status)
        Assert.EndsWith(location, r.Location)
        ' The title carries the user name, so each case checks only its own row.
        Assert.Equal(0L, Count("Title = 'Refused " & user & "'"))
    End Sub
End Class
