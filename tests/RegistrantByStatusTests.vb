Imports Xunit

Public Class RegistrantByStatusTests
    Private Const Page As String = "/Apps/Reports/RegistrantByStatus.aspx"

    ' A new participant with a form in each status given; returns the participantid.
    Private Shared Function Registrant(ByRef registryID As String, ByVal ParamArray statuses() As Integer) As Integer
        ' With no statuses the participant gets no form at all, which the No Forms case needs.
        Dim id As Integer = NewParticipant(registryID)
        For Each status As Integer In statuses
            ' Each status adds its own form dated now, so one participant can hold forms in
            ' several statuses.
            Sql("INSERT INTO polstform (participantid, rformstatusid, createdate) VALUES (@p0, @p1, now())", id, status)
        Next
        Return id
    End Function

    Private Shared Function ShowStatus(ByVal browser As Browser, ByVal status As Integer) As String
        ' The status value is set as an extra field, which replaces the checked item that Post
        ' collected, and the list is named as the postback target.
        Return browser.Post("rblStatusOptions", "rblStatusOptions", status.ToString()).Text
    End Function

    <Fact>
    Public Sub CreatedIsShownFirstAndAnotherStatusRebinds()
        Dim registryID As String = Nothing
        Registrant(registryID, 1)
        Dim browser As Browser = New Browser().Open(Page, NewUser("user"))
        ' Status 1 is checked on the first load, before any choice is posted.
        Assert.Matches("value=""1"" checked=""checked""", browser.Html)
        Assert.Contains("Created Active Revoked All Forms No Active Froms No Forms Assigned", browser.Text)
        ' Other tests' registrants fill the first pages, so the registry id column is filtered.
        Assert.Contains(registryID & " Test Ida Created", browser.Post("", "RadGrid1$i1$f0", registryID, "RadGrid1$i1$b0", "Filter").Text)
        ' The registrant holds only a status 1 form, so status 2 must drop them.
        Assert.DoesNotContain(registryID, ShowStatus(browser, 2))
    End Sub

    <Fact>
    Public Sub AllFormsNoFormsAndNoActiveFormsPickTheirRegistrants()
        ' A fresh hex token used as the last name lets the last-name filter isolate these three
        ' registrants.
        Dim active As String = Nothing, created As String = Nothing, none As String = Nothing, token As String = Guid.NewGuid().ToString("N")
        Sql("UPDATE participant SET lastname = @p0 WHERE participantid IN (@p1, @p2, @p3)", token,
            Registrant(active, 1, 2), Registrant(created, 1, 3), Registrant(none))
        Dim browser As Browser = New Browser().Open(Page, NewUser("user")).Post("", "RadGrid1$i1$f1", token, "RadGrid1$i1$b1", "Filter")

        ' Active has forms 1 and 2, created has 1 and 3, and none has no form. -1 takes both with
        ' forms, -2 only none, and -3 each one without a status 2 form. The page text is the
        ' failure message.
        Dim shown As String = ShowStatus(browser, -1)
        Assert.True(shown.Contains(active) AndAlso shown.Contains(created) AndAlso Not shown.Contains(none), shown)
        shown = ShowStatus(browser, -2)
        Assert.True(Not shown.Contains(active) AndAlso Not shown.Contains(created) AndAlso shown.Contains(none), shown)
        shown = ShowStatus(browser, -3)
        Assert.True(Not shown.Contains(active) AndAlso shown.Contains(created) AndAlso shown.Contains(none), shown)
    End Sub

    <Fact>
    Public Sub ViewOpensTheFormAndBackKeepsTheStatus()
        Dim registryID As String = Nothing
        ' The registrant has a single form, so the select yields just its polstformid.
        Dim polstFormID As Integer = Sql("SELECT polstformid FROM polstform WHERE participantid = @p0", Registrant(registryID, 2))
        Dim browser As Browser = New Browser().Open(Page, NewUser("user")).Post("", "RadGrid1$i1$f0", registryID, "RadGrid1$i1$b0", "Filter")
        ShowStatus(browser, 2)
        browser.Post(browser.LinkInRow(registryID, "btnlView")).FollowRedirect()
        Assert.Contains("Registry ID: " & registryID & " Form: " & polstFormID, browser.Text)
        ' rid=1 on the back address must bring status 2 back as checked.
        Assert.Matches("value=""2"" checked=""checked""", browser.Send("Reports/RegistrantByStatus.aspx?rid=1", Nothing).Html)
    End Sub
End Class
