Imports System.Web.UI.WebControls
Imports Polst.BusinessLogic
Imports Polst.BusinessLogic.Pages
Imports Polst.Model

''' <summary>
''' The form view that RedirectToPolstFormView opens: the participant, their form (-1 or 0: none),
''' and the back link saved in LastAdvancedSearch by the page that sent the browser here.
''' </summary>
Public Class Apps_PolstFormView
    Inherits System.Web.UI.Page

    Protected WithEvents lnkBack As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblRegistryID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPolstFormID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim pp As New ParticipantProvider
            ' Integer.Parse throws on a missing or non-numeric participantid, and GetParticipant
            ' throws when no row matches; either case goes to the Catch, so the labels below it
            ' stay as the markup left them.
            Dim participant As Participant = pp.GetParticipant(Integer.Parse(Request.Params("participantid")))
            lblName.Text = participant.FirstName & " " & participant.LastName
            lblRegistryID.Text = participant.RegistryID
            Dim polstFormID As Integer = Integer.Parse(Request.Params("polstformid"))
            ' RedirectToPolstFormView passes -1 for no form, so both -1 and 0 show "none"; only a
            ' positive id is printed.
            lblPolstFormID.Text = If(polstFormID > 0, polstFormID.ToString(), "none")

            Dim search As AdvancedSearchItem = SessionVars.LastAdvancedSearch
            ' With no saved search in the session, as on a direct visit or in a new session, the
            ' back link keeps the text and URL that the markup gives it.
            If Not search Is Nothing Then
                lnkBack.Text = search.BackButtonText
                lnkBack.NavigateUrl = search.NavigateBackURL
            End If
        Catch ex As Exception
            ' The message is shown before the mail is sent; SendErrorEmail reads the current
            ' request's URL, so it only works inside a request.
            lblMessage.Visible = True
            lblMessage.Text = "Error: " & ex.Message
            Dim errorHandler As New ErrorHandler
            errorHandler.SendErrorEmail(ex)
        End Try
    End Sub

End Class
