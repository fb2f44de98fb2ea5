Imports System.Text.RegularExpressions
Imports Xunit

Public Class SearchHistoryTests
    Private Const Page As String = "/Apps/SearchHistoryByUser.aspx"

    ' A search for Jane Doe, born in 1950, by the user that many days ago, that found those participants.
    Private Shared Function Search(ByVal user As Guid, ByVal daysAgo As Integer, ByVal ParamArray participantIDs() As Integer) As Integer
        ' searchdate goes back daysAgo whole days, and the shid comes back through RETURNING.
        Dim shid As Integer = Sql("INSERT INTO searchhistory (userid, searchdate, lastname, firstname, birthyear) " &
                                  "VALUES (@p0, now() - @p1 * interval '1 day', 'Doe', 'Jane', '1950') RETURNING shid", user, daysAgo)
        For Each id As Integer In participantIDs
            ' Values go in column order, the shid and then the participant. With no ids the search
            ' has no results.
            Sql("INSERT INTO searchresult VALUES (@p0, @p1)", shid, id)
        Next
        Return shid
    End Function

    <Fact>
    Public Sub AnAdminPicksAUserAndViewsOneOfTheirSearches()
        Dim admin As Guid = NewUser("admin"), clerk As Guid = NewUser("user")
        Dim shid As Integer = Search(clerk, 2)
        Dim browser As Browser = New Browser().Open(Page, admin)
        ' The list opens on the signed-in admin and has no All Users item.
        Assert.Equal(admin.ToString(), browser.Selected("ddlUsers"))
        Assert.DoesNotContain("All Users", browser.Text)
        browser.Post("ddlUsers", "ddlUsers", clerk.ToString())
        browser.Post(browser.LinkInRow("Doe", "btnlView"))
        ' The redirect is not followed; its Location must carry the search's shid.
        Assert.Equal("/Apps/Reports/SearchHistoryView.aspx?shid=" & shid, browser.Response.Headers.Location.ToString())
    End Sub

    <Fact>
    Public Sub AUserSeesOnlyTheirSearchesOfTheLastDays()
        Dim clerk As Guid = NewUser("user")
        Search(clerk, 5)
        Dim browser As Browser = New Browser().Open(Page, clerk)
        Assert.Matches("disabled=""disabled"" id=""ddlUsers""", browser.Html)
        Assert.Contains("Doe", browser.Text)
        Assert.DoesNotContain("Doe", browser.Post("", "txtDaysToGet", "4", "btnDaysToGet", "Get Searches").Text)
    End Sub

    <Fact>
    Public Sub AUserMissingFromTheListGetsOnlyTheirOwnSearches()
        Dim clerk As Guid = NewUser("user")
        Dim browser As Browser = New Browser().Open(Page, clerk)
        ' The clerk is deleted after the first load, so the clerk is missing from the users list
        ' on the next load.
        Sql("DELETE FROM users WHERE userid = @p0", clerk)
        ' The first option of the reloaded list is another user, who gets a search one day old.
        ' The clerk must stay selected, and that search must not show.
        Search(New Guid(Regex.Match(browser.Send(Page, Nothing).Html, "<option [^>]*value=""([^""]*)""").Groups(1).Value), 1)
        ' Naming the button as a field is how a click on it posts back.
        browser.Post("", "btnDaysToGet", "Get Searches")
        Assert.Equal(clerk.ToString(), browser.Selected("ddlUsers"))
        Assert.DoesNotContain("Doe", browser.Text)
    End Sub

    <Fact>
    Public Sub TheViewShowsTheSearchAndPagesItsResultsEachLinkedToItsForm()
        ' registryID only receives values here; each new participant overwrites it.
        Dim registryID As String = Nothing, withForm As Integer = NewParticipant(registryID), withoutForm As Integer = NewParticipant(registryID)
        Dim polstFormID As Integer = Sql("INSERT INTO polstform (participantid, rformstatusid) VALUES (@p0, 1) RETURNING polstformid", withForm)
        ' The query is lazy and makes its nine participants when ToArray runs, giving eleven
        ' results in all.
        Dim others = Enumerable.Range(0, 9).Select(Function(i) NewParticipant(registryID))
        Dim shid As Integer = Search(NewUser("user"), 1, {withForm, withoutForm}.Concat(others).ToArray())

        Dim browser As Browser = New Browser().Open("/Apps/Reports/SearchHistoryView.aspx?shid=" & shid, NewUser("user"))
        Assert.Contains("Last Name: Doe First Name: Jane Middle Name: Registry ID: Birth Date: __ / __ / 1950 Approximate Age: SSN:", browser.Text)
        Dim pages As String = browser.Html
        ' Ten view links fill the first page, so the eleventh result lands alone on page 2.
        Assert.Equal(10, Regex.Matches(pages, "lnkView").Count)
        browser.Post(browser.LinkInRow("$p2", "p2"))
        Assert.Equal(1, Regex.Matches(browser.Html, "lnkView").Count)
        ' The HTML of both pages is kept, since either participant may sit on either page.
        pages &= browser.Html
        Assert.Contains("participantid=" & withForm & "&amp;polstformid=" & polstFormID & """", pages)
        ' A participant without a form links with polstformid 0.
        Assert.Contains("participantid=" & withoutForm & "&amp;polstformid=0""", pages)

        ' Back on page 1, the RebindAndNavigate event must leave the grid with one link, the count
        ' the second page holds.
        browser.Post(browser.LinkInRow("$p1", "p1")).Post("RadAjaxManager1", "__EVENTARGUMENT", "RebindAndNavigate")
        Assert.Equal(1, Regex.Matches(browser.Html, "lnkView").Count)
    End Sub
End Class
