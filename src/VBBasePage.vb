Imports Polst.Model

''' <summary>The base of the pages that open a participant's POLST form.</summary>
Public Class VBBasePage
    Inherits System.Web.UI.Page

    ''' <summary>Sends the browser to the form view of that participant and form; -1 is no form.</summary>
    Public Sub RedirectToPolstFormView(ByVal participant As Participant, ByVal polstFormID As Integer)
        Response.Redirect("~/Apps/PolstFormView.aspx?participantid=" & participant.ParticipantID & "&polstformid=" & polstFormID)
    End Sub
End Class

Namespace ASP

    ''' <summary>The application class, which the pages' designer files name.</summary>
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class

End Namespace
