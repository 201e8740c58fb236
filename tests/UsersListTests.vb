Imports System.Text.RegularExpressions
Imports Xunit

<Collection("Site")>
Public Class UsersListTests
    Private ReadOnly m_Site As Site

    Public Sub New(ByVal site As Site)
        m_Site = site
    End Sub

    ''' <summary>
    ''' Returns a browser whose cookies hold a sign-in.
    ''' </summary>
    Private Function SignedIn(ByVal user As String, ByVal password As String) As Browser
        Dim b As Browser = m_Site.NewBrowser()
        b.SignIn(user, password)
        Return b
    End Function

    ' Data rows of a list page
    Private Shared Function Rows(ByVal body As String) As Integer
        ' Counts data rows by the mouseover handler that each row opens with.
        Return Regex.Matches(body, "<tr onmouseover=""ew_MouseOver").Count
    End Function

    ' Full names in the order shown
    Private Shared Function Names(ByVal body As String) As String()
        ' Takes the text of the first cell's div in each row whose row anchor follows it, in page
        ' order.
        Return Regex.Matches(body, "<td>\s*<div>([^<]*)</div>\s*<a name=""Users_list_row_").Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    <Fact>
    Public Sub ListsUsersTwentyAPage()
        Dim b As Browser = SignedIn("admin", "master")
        Dim r As Browser.Answer = b.GetPage("Userslist.aspx")
        Assert.Equal(200, r.Status)
        ' Twenty of the twenty-five records are shown, and the range text appears twice on the
        ' page.
        Assert.Equal(20, Rows(r.Body))
        Assert.Equal(2, Regex.Matches(r.Body, "Records&nbsp;1&nbsp;to&nbsp;20&nbsp;of&nbsp;25").Count)
        Assert.Contains("<a href=""Userslist.aspx?start=21""><img src=""aspximages/next.gif""", r.Body)
        Assert.Contains("href=""Usersdelete.aspx?UserID=1"">Delete</a>", r.Body)
        Assert.Contains("href=""Usersadd.aspx""", r.Body)
        Assert.Contains("ew_MouseOver(event, this);", r.Body)
        ' Second page by start or by page number; the page is kept in session
        For Each url As String In {"Userslist.aspx?start=21", "Userslist.aspx?pageno=2", "Userslist.aspx"}
            r = b.GetPage(url)
            Assert.Equal(5, Rows(r.Body))
            Assert.Contains("Records&nbsp;21&nbsp;to&nbsp;25&nbsp;of&nbsp;25", r.Body)
            Assert.Contains("name=""pageno"" id=""pageno"" value=""2""", r.Body)
        Next
    End Sub

    <Fact>
    Public Sub SortsByColumnBothWays()
        Dim b As Browser = SignedIn("admin", "master")
        ' The first order=FullName sorts ascending, and the same link again flips the order to
        ' descending.
        Dim r As Browser.Answer = b.GetPage("Userslist.aspx?order=FullName")
        Assert.Equal({"Adam Baker", "Bella Carter", "Caleb Dawson"}, Names(r.Body).Take(3))
        Assert.Contains("Full Name</td><td style=""width: 10px;""><img src=""aspximages/sortup.gif""", r.Body)
        ' The header link then offers DESC.
        Assert.Contains("order=FullName&amp;ordertype=DESC", r.Body)
        r = b.GetPage("Userslist.aspx?order=FullName")
        Assert.Equal({"Wendy Young", "Victor Walsh", "Ursula Vance"}, Names(r.Body).Take(3))
        Assert.Contains("Full Name</td><td style=""width: 10px;""><img src=""aspximages/sortdown.gif""", r.Body)
        ' The order is kept in session, across pages
        r = b.GetPage("Userslist.aspx?start=21")
        Assert.Equal({"Ethan Foster", "Diana Evans", "Caleb Dawson", "Bella Carter", "Adam Baker"}, Names(r.Body))
        ' An explicit order type wins over the toggle
        r = b.GetPage("Userslist.aspx?order=FullName&ordertype=DESC")
        Assert.Equal("Wendy Young", Names(r.Body)(0))
    End Sub

    <Fact>
    Public Sub RecordsPerPageIsKeptInSession()
        Dim b As Browser = SignedIn("admin", "master")
        ' Moving to page two first shows that changing the page size goes back to record 1.
        b.GetPage("Userslist.aspx?start=21")
        Dim r As Browser.Answer = b.GetPage("Userslist.aspx?RecPerPage=50")
        Assert.Equal(25, Rows(r.Body))
        Assert.Contains("Records&nbsp;1&nbsp;to&nbsp;25&nbsp;of&nbsp;25", r.Body)
        ' The page size stays at 50 on a plain request.
        r = b.GetPage("Userslist.aspx")
        Assert.Equal(25, Rows(r.Body))
        Assert.Contains("<option value=""50"" selected=""selected"">", r.Body)
    End Sub

    <Theory>
    <InlineData("excel", "application/vnd.ms-excel", "attachment; filename=Users.xls")>
    <InlineData("word", "application/vnd.ms-word", "attachment; filename=Users.doc")>
    Public Sub ExportsAllRecordsWithoutScriptsOrLinks(ByVal type As String, ByVal contentType As String, ByVal disposition As String)
        ' The export returns every record in one file, with a download disposition.
        Dim r As Browser.Answer = SignedIn("admin", "master").GetPage("Userslist.aspx?export=" & type)
        Assert.Equal(contentType, r.ContentHeaders.ContentType.MediaType)
        Assert.Equal(disposition, r.ContentHeaders.ContentDisposition?.ToString())
        Assert.Equal(25, Rows(r.Body))
        ' The export carries no scripts, no pager form, no links and no sort calls.
        Assert.DoesNotContain("<script", r.Body)
        Assert.DoesNotContain("ewpagerform", r.Body)
        Assert.DoesNotContain("href=", r.Body)
        Assert.DoesNotContain("ew_Sort", r.Body)
    End Sub

    <Theory>
    <InlineData("viewer", "viewer", 20)>
    <InlineData("guest", "guest", 0)>
    Public Sub RightsDecideRowsAndLinks(ByVal user As String, ByVal password As String, ByVal rowCount As Integer)
        Dim r As Browser.Answer = SignedIn(user, password).GetPage("Userslist.aspx")
        Assert.Equal(200, r.Status)
        Assert.Equal(rowCount, Rows(r.Body))
        ' The message appears exactly when no rows are shown.
        Assert.Equal(rowCount = 0, r.Body.Contains("You do not have the right permission to view the page"))
        Assert.DoesNotContain("Usersdelete.aspx", r.Body)
        Assert.DoesNotContain("Usersadd.aspx", r.Body)
    End Sub
End Class
