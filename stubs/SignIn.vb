' Stand-in for the registry's sign-in, which is not part of this code: "?user=NAME" on any page signs
' that user in for the rest of the session, with the id, full name and role that the users table holds.
Imports System.Web
Imports Polst.BusinessLogic
Imports Polst.BusinessLogic.Pages
Imports Polst.Model

Public Class SignInModule
    Implements IHttpModule

    Public Sub Init(ByVal application As HttpApplication) Implements IHttpModule.Init
        AddHandler application.PostAcquireRequestState, AddressOf SignIn
    End Sub

    Private Sub SignIn(ByVal sender As Object, ByVal e As EventArgs)
        Dim name As String = HttpContext.Current.Request.QueryString("user")
        If name Is Nothing OrElse HttpContext.Current.Session Is Nothing Then Return
        For Each row As DataRow In New UserProvider().GetAllUsers().Rows
            If row("username") = name Then
                SessionVars.CurrentUser = New AspnetUser With {.UserID = row("userid"), .FullName = row("fullname"), .Role = row("role")}
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub
End Class
