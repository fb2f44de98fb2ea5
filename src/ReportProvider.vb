Imports Polst.Model

Namespace Polst.BusinessLogic

    ''' <summary>
    ''' The reports' queries. In the reports by user, a user id of "" stands for every user and days
    ''' for the window that ends now.
    ''' </summary>
    Public Class ReportProvider

        ' The rows of a query whose userColumn is the user and whose dateColumn lies in the window.
        Private Function ByUser(ByVal sql As String, ByVal userColumn As String, ByVal dateColumn As String, ByVal userID As String, ByVal days As Integer) As DataTable
            Return GetTable(sql & " WHERE (@p0 = '' OR " & userColumn & "::text = @p0) AND " & dateColumn &
                            " >= now() - @p1 * interval '1 day' ORDER BY " & dateColumn & " DESC", userID, days)
        End Function

        Public Function GetFormsEnteredByUser(ByVal userID As String, ByVal days As Integer) As DataTable
            Return ByUser("SELECT u.fullname, p.participantid, p.registryid, p.lastname, p.firstname, f.polstformid, f.createdate " &
                          "FROM polstform f JOIN participant p ON p.participantid = f.participantid JOIN users u ON u.userid = f.createdby",
                          "f.createdby", "f.createdate", userID, days)
        End Function

        Public Function GetFormsUpdatedByUser(ByVal userID As String, ByVal days As Integer) As DataTable
            Return ByUser("SELECT u.fullname, p.participantid, p.registryid, p.lastname, p.firstname, f.polstformid, s.rformstatus, f.updatedate " &
                          "FROM polstform f JOIN participant p ON p.participantid = f.participantid JOIN users u ON u.userid = f.updatedby " &
                          "JOIN rformstatus s ON s.rformstatusid = f.rformstatusid",
                          "f.updatedby", "f.updatedate", userID, days)
        End Function

        Public Function GetFormsUploadedByUser(ByVal userID As String, ByVal days As Integer) As DataTable
            Return ByUser("SELECT u.fullname, p.registryid, f.uploaddate, f.uploadfilename " &
                          "FROM polstform f JOIN participant p ON p.participantid = f.participantid JOIN users u ON u.userid = f.uploadedby",
                          "f.uploadedby", "f.uploaddate", userID, days)
        End Function

        ''' <summary>The participant's latest form is in polstformid, empty where they have none.</summary>
        Public Function ParticipantsUpdatedByUser(ByVal userID As String, ByVal days As Integer) As DataTable
            Return ByUser("SELECT u.fullname, p.participantid, p.registryid, p.lastname, p.firstname, p.updatedate, " &
                          "(SELECT max(f.polstformid) FROM polstform f WHERE f.participantid = p.participantid) AS polstformid " &
                          "FROM participant p JOIN users u ON u.userid = p.updatedby",
                          "p.updatedby", "p.updatedate", userID, days)
        End Function

        Public Function GetArchivedParticipants(ByVal userID As String, ByVal days As Integer) As DataTable
            Return ByUser("SELECT u.fullname, p.registryid, p.lastname, p.firstname, p.birthdate, p.archivedate, p.archivereason " &
                          "FROM participant p JOIN users u ON u.userid = p.archivedby",
                          "p.archivedby", "p.archivedate", userID, days)
        End Function

        ''' <summary>
        ''' One row a form, with the participant, of the forms in that status. -1: every form; -2: the
        ''' participants with no form; -3: the participants none of whose forms is active, and their
        ''' forms. Where a participant has no form, polstformid is -1.
        ''' </summary>
        Public Function GetParticipantByStatusList(ByVal statusID As Integer) As DataTable
            Return GetTable("SELECT p.participantid, p.registryid, p.lastname, p.firstname, COALESCE(f.polstformid, -1) AS polstformid, " &
                            "s.rformstatus, f.createdate FROM participant p LEFT JOIN polstform f ON f.participantid = p.participantid " &
                            "LEFT JOIN rformstatus s ON s.rformstatusid = f.rformstatusid WHERE CASE @p0 " &
                            "WHEN -1 THEN f.polstformid IS NOT NULL WHEN -2 THEN f.polstformid IS NULL " &
                            "WHEN -3 THEN NOT EXISTS (SELECT 1 FROM polstform a WHERE a.participantid = p.participantid AND a.rformstatusid = @p1) " &
                            "ELSE f.rformstatusid = @p0 END ORDER BY p.lastname, p.firstname, f.polstformid",
                            statusID, CInt(POLSTForm.Registry_Form_Status.Active))
        End Function

        ''' <summary>The searches that the user made in the window, latest first.</summary>
        Public Function GetSearchHistoryByUser(ByVal userID As Guid, ByVal days As Integer) As DataTable
            Return ByUser("SELECT h.shid, h.searchdate, h.lastname, h.firstname, h.registryid FROM searchhistory h",
                          "h.userid", "h.searchdate", userID.ToString(), days)
        End Function

        ''' <summary>
        ''' A search; SearchResults holds one table of the participants it found, each with their
        ''' latest form in polstformid, empty where they have none.
        ''' </summary>
        Public Function GetSearchHistoryItem(ByVal shid As Integer) As SearchHistoryItem
            Dim row As DataRow = GetTable("SELECT * FROM searchhistory WHERE shid = @p0", shid).Rows(0)
            Dim item As New SearchHistoryItem With {
                .FirstName = row("firstname").ToString(), .LastName = row("lastname").ToString(),
                .MiddleName = row("middlename").ToString(), .RegistryID = row("registryid").ToString(),
                .BirthDay = row("birthday").ToString(), .BirthMonth = row("birthmonth").ToString(),
                .BirthYear = row("birthyear").ToString(), .ApproxAge = row("approxage").ToString(),
                .GenderID = row("genderid").ToString(), .SSN = row("ssn").ToString(),
                .Address = row("address").ToString(), .City = row("city").ToString(), .County = row("county").ToString(),
                .State = row("state").ToString(), .Zip = row("zip").ToString(),
                .SearchResults = New DataSet}
            item.SearchResults.Tables.Add(GetTable("SELECT p.participantid, p.registryid, p.lastname, p.firstname, p.birthdate, " &
                "(SELECT max(f.polstformid) FROM polstform f WHERE f.participantid = p.participantid) AS polstformid " &
                "FROM searchresult r JOIN participant p ON p.participantid = r.participantid WHERE r.shid = @p0 ORDER BY p.lastname, p.firstname", shid))
            Return item
        End Function
    End Class

End Namespace
