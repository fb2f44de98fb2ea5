' Shows a grid of one user's search history over a chosen number of days. On first load the
' dropdown lists all users with no "All" entry. The current user is selected and their history is
' bound using their own Guid, and non-admins are locked to their own entry. Later user changes,
' day-count button clicks and grid commands each query again, using the dropdown value parsed as a
' Guid and the textbox day count. An AJAX request clears sorting and grouping and rebinds the
' grid. Viewing a row redirects to a detail page.
Imports Telerik.Web.UI
Imports Polst.BusinessLogic
Imports Polst.Model
Imports System.Web.UI.WebControls


Public Class Apps_SearchHistoryByUser
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If Not Page.IsPostBack Then

                Dim us As New UserProvider

                ddlUsers.DataSource = us.GetAllUsers
                ddlUsers.DataTextField = "fullname"
                ddlUsers.DataValueField = "userid"
                ddlUsers.DataBind()

                Dim u As User = Pages.SessionVars.CurrentUser
                ' If the current user is not in the list, the grid stays empty; a non-admin's own
                ' entry is added below.
                Dim itemToSelect As ListItem = ddlUsers.Items.FindByValue(CType(u, AspnetUser).UserID.ToString)
                If Not itemToSelect Is Nothing Then
                    itemToSelect.Selected = True

                    ' Get the initial data
                    Dim rp As New ReportProvider
                    ' The first query uses the user's Guid directly, not the dropdown value. Its
                    ' result matches the selected item found above.
                    Dim dt As DataTable = rp.GetSearchHistoryByUser(CType(u, AspnetUser).UserID, CInt(txtDaysToGet.Text))
                    RadGrid1.DataSource = dt
                    RadGrid1.DataBind()
                End If

                If u.Role.ToLower <> "admin" Then
                    ' The appended entry is selected so that later postbacks parse its value as
                    ' this user's Guid. No data is loaded for it on this first request.
                    If itemToSelect Is Nothing Then ddlUsers.Items.Add(New ListItem(u.FullName, CType(u, AspnetUser).UserID.ToString) With {.Selected = True})
                    ddlUsers.Enabled = False
                Else
                    ddlUsers.Enabled = True
                End If
            End If

        Catch ex1 As Threading.ThreadAbortException
            ' Do nothing
        Catch ex As Exception
            lblMessage.Visible = True
            lblMessage.Text = "Error: " & ex.Message
            Dim err As New ErrorHandler
            err.SendErrorEmail(ex)
        End Try
    End Sub

    Protected Sub btnlView_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim b As LinkButton = CType(sender, LinkButton)
        ' The row's CommandArgument is appended to the query string as it stands and read as shid
        ' by the detail page.
        Response.Redirect("~/Apps/Reports/SearchHistoryView.aspx?shid=" & b.CommandArgument)
    End Sub

    Protected Sub RadAjaxManager1_AjaxRequest(ByVal sender As Object, ByVal e As Telerik.Web.UI.AjaxRequestEventArgs) Handles RadAjaxManager1.AjaxRequest
        ' Both arguments drop sort and group expressions before Rebind. RebindAndNavigate also
        ' moves to the last page, using the page count from the previous binding.
        If e.Argument = "Rebind" Then
            RadGrid1.MasterTableView.SortExpressions.Clear()
            RadGrid1.MasterTableView.GroupByExpressions.Clear()
            RadGrid1.Rebind()
        ElseIf e.Argument = "RebindAndNavigate" Then
            RadGrid1.MasterTableView.SortExpressions.Clear()
            RadGrid1.MasterTableView.GroupByExpressions.Clear()
            ' PageCount - 1 is the last page index.
            RadGrid1.MasterTableView.CurrentPageIndex = RadGrid1.MasterTableView.PageCount - 1
            RadGrid1.Rebind()
        End If
    End Sub

    Protected Sub ddlUsers_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlUsers.SelectedIndexChanged
        Try
            ' Get the data
            Dim rp As New ReportProvider
            ' New Guid throws on a value that is not a Guid, and the Catch below reports it in
            ' lblMessage.
            Dim dt As DataTable = rp.GetSearchHistoryByUser(New Guid(ddlUsers.SelectedValue), CInt(txtDaysToGet.Text))

            RadGrid1.DataSource = dt
            RadGrid1.DataBind()
        Catch ex1 As Threading.ThreadAbortException
            ' Do nothing
        Catch ex As Exception
            lblMessage.Visible = True
            lblMessage.Text = "Error: " & ex.Message
            Dim err As New ErrorHandler
            err.SendErrorEmail(ex)
        End Try

    End Sub

    Protected Sub RadGrid1_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs) Handles RadGrid1.ItemCommand
        Try
            ' Get the data
            Dim rp As New ReportProvider
            ' Paging, sorting and other grid commands reload the data from the current dropdown
            ' and textbox values before the grid applies the command.
            Dim dt As DataTable = rp.GetSearchHistoryByUser(New Guid(ddlUsers.SelectedValue), CInt(txtDaysToGet.Text))
            RadGrid1.DataSource = dt
            RadGrid1.DataBind()
        Catch ex1 As Threading.ThreadAbortException
            ' Do nothing
        Catch ex As Exception
            lblMessage.Visible = True
            lblMessage.Text = "Error: " & ex.Message
            Dim err As New ErrorHandler
            err.SendErrorEmail(ex)
        End Try
    End Sub

    Protected Sub btnDaysToGet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDaysToGet.Click
        Try
            ' Get the data
            Dim rp As New ReportProvider
            ' A changed day count applies only to the user currently selected in the dropdown.
            Dim dt As DataTable = rp.GetSearchHistoryByUser(New Guid(ddlUsers.SelectedValue), CInt(txtDaysToGet.Text))
            RadGrid1.DataSource = dt
            RadGrid1.DataBind()
        Catch ex1 As Threading.ThreadAbortException
            ' Do nothing
        Catch ex As Exception
            lblMessage.Visible = True
            lblMessage.Text = "Error: " & ex.Message
            Dim err As New ErrorHandler
            err.SendErrorEmail(ex)
        End Try

    End Sub

End Class
