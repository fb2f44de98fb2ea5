Imports Xunit

Public Class FormsEnteredByUserTests
    Private Const Page As String = "/Apps/Reports/FormsEnteredByUser.aspx"

    ' A form of a new participant, entered by the user that many days ago; returns its polstformid.
    Private Shared Function EnterForm(ByVal user As Guid, ByVal daysAgo As Integer, ByRef registryID As String) As Integer
        ' Sql hands back the RETURNING value, the new polstformid. NewParticipant runs first, as
        ' an argument, and fills registryID through ByRef. The createdate is moved back by whole
        ' days, so daysAgo 5 dates the form five days before now.
        Return Sql("INSERT INTO polstform (participantid, rformstatusid, createdby, createdate) " &
                   "VALUES (@p0, 1, @p1, now() - @p2 * interval '1 day') RETURNING polstformid", NewParticipant(registryID), user, daysAgo)
    End Function

    <Fact>
    Public Sub AdminSeesTheFormsOfAllUsersOrOfTheChosenUser()
        Dim admin As Guid = NewUser("admin"), clerk As Guid = NewUser("user"), registryID As String = Nothing
        EnterForm(clerk, 2, registryID)
        Dim browser As Browser = New Browser().Open(Page, admin)
        ' The users list shows each user by full name, which NewUser makes "User " plus the id;
        ' the .* lets other entries stand between All Users and the clerk.
        Assert.Matches("User: All Users .*User " & clerk.ToString(), browser.Text)
        ' Other tests' forms fill the first page of All Users, so the registry id column is filtered.
        Assert.Contains(registryID, browser.Post("", "RadGrid1$i1$f1", registryID, "RadGrid1$i1$b1", "Filter").Text)

        ' Target ddlUsers imitates the list's change postback. The admin entered no form, so
        ' choosing the admin must hide the clerk's form, which choosing the clerk then shows.
        Assert.DoesNotContain(registryID, browser.Post("ddlUsers", "ddlUsers", admin.ToString()).Text)
        Assert.Contains(registryID, browser.Post("ddlUsers", "ddlUsers", clerk.ToString()).Text)
    End Sub

    <Fact>
    Public Sub OnlyFormsOfTheLastDaysAreListed()
        Dim admin As Guid = NewUser("admin"), registryID As String = Nothing
        EnterForm(admin, 5, registryID)
        ' Choosing the admin narrows the grid to the admin's own forms, so other tests' forms
        ' can't push this one off the first page.
        Dim browser As Browser = New Browser().Open(Page, admin).Post("ddlUsers", "ddlUsers", admin.ToString())
        ' The form is five days old, so a count of 4 must leave it out and a count of 6 must take
        ' it in.
        Assert.DoesNotContain(registryID, browser.Post("", "txtDaysToGet", "4", "btnDaysToGet", "Get Forms").Text)
        Assert.Contains(registryID, browser.Post("", "txtDaysToGet", "6", "btnDaysToGet", "Get Forms").Text)
    End Sub

    <Fact>
    Public Sub AUserWhoIsNotAnAdminSeesOnlyTheirOwnForms()
        Dim clerk As Guid = NewUser("user"), other As Guid = NewUser("user"), own As String = Nothing, others As String = Nothing
        EnterForm(clerk, 1, own)
        EnterForm(other, 1, others)
        Dim browser As Browser = New Browser().Open(Page, clerk)
        ' Post skips disabled lists, so a user who is not an admin has no other user to send back.
        Assert.Matches("<select [^>]*disabled=""disabled"" id=""ddlUsers""", browser.Html)
        Assert.Equal(clerk.ToString(), browser.Selected("ddlUsers"))
        Assert.Contains(own, browser.Text)
        Assert.DoesNotContain(others, browser.Text)
    End Sub

    <Fact>
    Public Sub ViewOpensTheFormAndBackRestoresTheReport()
        Dim admin As Guid = NewUser("admin"), clerk As Guid = NewUser("user"), registryID As String = Nothing
        Dim polstFormID As Integer = EnterForm(clerk, 3, registryID)
        Dim browser As Browser = New Browser().Open(Page, admin).Post("ddlUsers", "ddlUsers", clerk.ToString())
        browser.Post("", "txtDaysToGet", "7", "btnDaysToGet", "Get Forms")

        ' The View click answers with a redirect, which the Browser does not follow by itself, so
        ' FollowRedirect fetches the form page.
        browser.Post(browser.LinkInRow(registryID, "btnlView")).FollowRedirect()
        Assert.Contains("Registry ID: " & registryID & " Form: " & polstFormID, browser.Text)
        Assert.Contains("<a id=""lnkBack"" href=""Reports/FormsEnteredByUser.aspx?rid=1"">Back to Report</a>", browser.Html)

        ' The relative path resolves against the last page that held a form, as the Back link's
        ' href would. rid=1 must bring back the chosen user, the 7 days and the list.
        browser.Send("Reports/FormsEnteredByUser.aspx?rid=1", Nothing)
        Assert.Equal(clerk.ToString(), browser.Selected("ddlUsers"))
        Assert.Contains("value=""7""", browser.Html)
        Assert.Contains(registryID, browser.Text)
    End Sub

    <Fact>
    Public Sub ExportSendsEveryRowAndTheFooterWithoutTheViewColumn()
        ' registryIDs(10) declares eleven slots, 0 to 10, one per form.
        Dim admin As Guid = NewUser("admin"), clerk As Guid = NewUser("user"), registryIDs(10) As String
        For i As Integer = 0 To 10
            EnterForm(clerk, 1, registryIDs(i))
        Next
        Dim browser As Browser = New Browser().Open(Page, admin).Post("ddlUsers", "ddlUsers", clerk.ToString())
        ' With eleven forms at least one is off the first grid page, so the export below must
        ' carry rows that the screen does not show.
        Assert.DoesNotContain(registryIDs(0), browser.Text)

        ' Body holds the export, while Html changes only if the reply holds a form.
        browser.Post("ExportToWord")
        Assert.Equal("application/msword", browser.Response.Content.Headers.ContentType.MediaType)
        Assert.StartsWith("attachment", browser.Response.Content.Headers.ContentDisposition.ToString())
        Assert.All(registryIDs, Sub(id) Assert.Contains(id, browser.Body))
        ' No day count was posted, so the footer names 30 days and spans 6 columns.
        Assert.Contains("<td colspan=""6"">Forms entered by User " & clerk.ToString() & " in the last 30 days</td>", browser.Body)
        Assert.DoesNotContain("View", browser.Body)
    End Sub

    <Fact>
    Public Sub AnEmptyDayCountShowsTheValidatorAndTheErrorAndMailsIt()
        Dim admin As Guid = NewUser("admin"), mails As Integer = MailCount()
        Dim browser As Browser = New Browser().Open(Page, admin).Post("", "txtDaysToGet", "", "btnDaysToGet", "Get Forms")
        Assert.Contains("Enter the number of days.", browser.Text)
        Assert.Contains("Error: ", browser.Text)
        ' Exactly one new file in the mail folder shows that the error was mailed once.
        Assert.Equal(mails + 1, MailCount())
    End Sub
End Class
