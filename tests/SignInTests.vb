Imports Xunit

<Collection("Site")>
Public Class SignInTests
    Private ReadOnly m_Site As Site

    Public Sub New(ByVal site As Site)
        m_Site = site
    End Sub

    <Fact>
    Public Sub SignedOutPageGoesToLoginAndReturnsAfterSignIn()
        Dim b As Browser = m_Site.NewBrowser()
        ' A signed-out visit to a protected page redirects to login.
        Dim r As Browser.Answer = b.GetPage("CityDictionarydelete.aspx?DictionaryID=3")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/login.aspx", r.Location)
        ' Signing in on the same browser returns to the page asked for earlier, which is held in
        ' the session its cookies point to.
        r = b.SignIn("admin", "master")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/CityDictionarydelete.aspx?DictionaryID=3", r.Location)
        ' The page then opens for key 3.
        Assert.Contains("name=""key_m"" id=""key_m"" value=""3""", b.GetPage(r.Location).Body)
    End Sub

    <Fact>
    Public Sub SignInWithNoLastPageGoesToUsersList()
        ' A fresh browser has no earlier page, so sign-in goes to the users list.
        Dim r As Browser.Answer = m_Site.NewBrowser().SignIn("admin", "master")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/Userslist.aspx", r.Location)
    End Sub

    <Theory>
    <InlineData("admin", "wrong", "Incorrect user name or password")>
    <InlineData("nobody", "master", "Incorrect user name or password")>
    <InlineData("admin", "", "Please enter password")>
    <InlineData("", "master", "Please enter user name")>
    Public Sub FailedSignInShowsMessageAndKeepsUserName(ByVal user As String, ByVal password As String, ByVal message As String)
        ' Each case fails sign-in for a different reason, and the form comes back with the message
        ' and the typed user name.
        Dim b As Browser = m_Site.NewBrowser()
        Dim r As Browser.Answer = b.SignIn(user, password)
        Assert.Equal(200, r.Status)
        Assert.Contains(message, r.Body)
        Assert.Contains("name=""username"" id=""username"" size=""20"" value=""" & user & """", r.Body)
        ' The browser is still signed out afterwards.
        Assert.Equal(302, b.GetPage("CityDictionarydelete.aspx?DictionaryID=3").Status)
    End Sub

    <Fact>
    Public Sub RememberMeCookieSignsInANewSession()
        Dim b As Browser = m_Site.NewBrowser()
        ' Asking to be remembered sets a cookie beyond the session one.
        b.SignIn("admin", "master", True)
        Dim fresh As Browser = m_Site.NewBrowser()
        Dim uri As New Uri(m_Site.BaseUrl)
        ' Only that cookie is copied into a new browser, so no session carries over.
        fresh.Cookies.Add(uri, b.Cookies.GetCookies(uri)("Travel_System_Centralized"))
        Dim r As Browser.Answer = fresh.GetPage("CityDictionarydelete.aspx?DictionaryID=3")
        ' The cookie alone signs the new session in.
        Assert.Equal(200, r.Status)
        Assert.Contains("value=""3""", r.Body)
        ' Without the cookie, a new session is signed out
        Assert.Equal(302, m_Site.NewBrowser().GetPage("CityDictionarydelete.aspx?DictionaryID=3").Status)
    End Sub
End Class
