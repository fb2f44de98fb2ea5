Imports Xunit

''' <summary>The other reports by user: forms updated and uploaded, participants updated and archived.</summary>
Public Class UserReportsTests

    ' Each SQL gives the participant @p0 a row of that report, by the user @p1, @p2 days ago.
    Private Const Updated As String = "INSERT INTO polstform (participantid, rformstatusid, updatedby, updatedate) VALUES (@p0, 2, @p1, now() - @p2 * interval '1 day') RETURNING polstformid"
    ''' <summary>
    ''' With no RETURNING, Sql gives Nothing here and for both UPDATEs, so an id from OpenWithRow is
    ''' a form id only with Updated.
    ''' </summary>
    Private Const Uploaded As String = "INSERT INTO polstform (participantid, rformstatusid, uploadedby, uploaddate, uploadfilename) VALUES (@p0, 1, @p1, now() - @p2 * interval '1 day', 'scan.pdf')"
    Private Const ParticipantUpdated As String = "UPDATE participant SET updatedby = @p1, updatedate = now() - @p2 * interval '1 day' WHERE participantid = @p0"
    Private Const Archived As String = "UPDATE participant SET archivedby = @p1, archivedate = now() - @p2 * interval '1 day', archivereason = 'Moved away' WHERE participantid = @p0"

    ' Opens the page as an admin with the clerk chosen, after giving a new participant that row.
    Private Shared Function OpenWithRow(ByVal page As String, ByVal sql As String, ByRef registryID As String, Optional ByRef id As Object = Nothing) As Browser
        Dim admin As Guid = NewUser("admin"), clerk As Guid = NewUser("user")
        ' The parameter sql hides the module's Sql function, because VB ignores case, so the call
        ' names Registry. The row is one day old.
        id = Registry.Sql(sql, NewParticipant(registryID), clerk, 1)
        ' Choosing the clerk in ddlUsers limits the admin's view to the clerk's rows.
        Return New Browser().Open("/Apps/Reports/" & page, admin).Post("ddlUsers", "ddlUsers", clerk.ToString())
    End Function

    <Theory>
    <InlineData("FormsUpdatedByUser.aspx", Updated)>
    <InlineData("FormsUploadedByUser.aspx", Uploaded)>
    <InlineData("ParticipantsUpdatedByUser.aspx", ParticipantUpdated)>
    <InlineData("ArchivedRegistrants.aspx", Archived)>
    Public Sub AUserSeesTheirRowsOfTheLastDays(ByVal page As String, ByVal sql As String)
        Dim clerk As Guid = NewUser("user"), registryID As String = Nothing
        ' A row five days old must show with the default day count and must go once the count is
        ' 4.
        Registry.Sql(sql, NewParticipant(registryID), clerk, 5)
        Dim browser As Browser = New Browser().Open("/Apps/Reports/" & page, clerk)
        Assert.Contains(registryID, browser.Text)
        Assert.DoesNotContain(registryID, browser.Post("", "txtDaysToGet", "4", "btnDaysToGet", "Get Report").Text)
    End Sub

    <Theory>
    <InlineData("FormsEnteredByUser.aspx")>
    <InlineData("FormsUpdatedByUser.aspx")>
    <InlineData("FormsUploadedByUser.aspx")>
    <InlineData("ParticipantsUpdatedByUser.aspx")>
    <InlineData("ArchivedRegistrants.aspx")>
    Public Sub AUserMissingFromTheListIsLockedOnThemselves(ByVal page As String)
        Dim clerk As Guid = NewUser("user")
        Dim browser As Browser = New Browser().Open("/Apps/Reports/" & page, clerk)
        ' The clerk is deleted after the first load, so the reload and the click below run for a
        ' user whom the list lacks. The clerk must stay selected with no error shown.
        Registry.Sql("DELETE FROM users WHERE userid = @p0", clerk)
        browser.Send("/Apps/Reports/" & page, Nothing).Post("", "btnDaysToGet", "Get Report")
        Assert.Equal(clerk.ToString(), browser.Selected("ddlUsers"))
        Assert.DoesNotContain("Error", browser.Text)
    End Sub

    <Fact>
    Public Sub FormsUpdatedViewOpensTheFormAndBackRestoresTheUser()
        Dim registryID As String = Nothing, polstFormID As Object = Nothing
        Dim browser As Browser = OpenWithRow("FormsUpdatedByUser.aspx", Updated, registryID, polstFormID)
        ' The clerk's id is read back from the list, because OpenWithRow does not return it.
        Dim clerk As String = browser.Selected("ddlUsers")
        ' The Updated row gives the form status 2, which the grid shows as Active.
        Assert.Contains(registryID & " Test Ida Active", browser.Text)

        browser.Post(browser.LinkInRow(registryID, "btnlView")).FollowRedirect()
        Assert.Contains("Registry ID: " & registryID & " Form: " & polstFormID, browser.Text)
        ' rid=1 must bring the clerk back as the chosen user.
        Assert.Equal(clerk, browser.Send("Reports/FormsUpdatedByUser.aspx?rid=1", Nothing).Selected("ddlUsers"))
    End Sub

    <Fact>
    Public Sub ParticipantsUpdatedViewOfAParticipantWithNoFormOpensNoForm()
        Dim registryID As String = Nothing
        Dim browser As Browser = OpenWithRow("ParticipantsUpdatedByUser.aspx", ParticipantUpdated, registryID)
        ' The redirect is checked before it is followed: a participant with no form is sent with
        ' polstformid -1.
        browser.Post(browser.LinkInRow(registryID, "btnlView"))
        Assert.EndsWith("&polstformid=-1", browser.Response.Headers.Location.ToString())
        Assert.Contains("Registry ID: " & registryID & " Form: none", browser.FollowRedirect().Text)
        ' Going back with rid=1 must list the participant again.
        Assert.Contains(registryID, browser.Send("Reports/ParticipantsUpdatedByUser.aspx?rid=1", Nothing).Text)
    End Sub

    <Theory>
    <InlineData("FormsUploadedByUser.aspx", Uploaded, "scan.pdf", 4)>
    <InlineData("ArchivedRegistrants.aspx", Archived, "Moved away", 7)>
    Public Sub ExportLeavesOutTheLastColumnAndSpansTheFooter(ByVal page As String, ByVal sql As String, ByVal lastColumn As String, ByVal columns As Integer)
        Dim registryID As String = Nothing
        Dim browser As Browser = OpenWithRow(page, sql, registryID)
        Assert.Contains(lastColumn, browser.Text)
        browser.Post("ExportToWord")
        Assert.Equal("application/msword", browser.Response.Content.Headers.ContentType.MediaType)
        Assert.Contains(registryID, browser.Body)
        ' The export drops the last column, so its value must be absent while the registry id
        ' stays.
        Assert.DoesNotContain(lastColumn, browser.Body)
        ' \w+ \w+ matches the footer's two opening words before "by User".
        Assert.Matches("<td colspan=""" & columns & """>\w+ \w+ by User ", browser.Body)
    End Sub
End Class
