' Shows a report grid of forms entered by a chosen user over a chosen number of days. On first
' load the user dropdown is filled with an "All Users" entry on top and locked to the current user
' for non-admins. When the query string carries rid, the user and day count are restored from the
' search saved in session. After that, every user change, day-count button click and grid command
' calls BindData, which rereads the dropdown and textbox each time. Viewing a row saves the
' current filters to session before redirecting. The Word export rebinds the grid without paging
' or filtering first.
Imports Polst.BusinessLogic
Imports Polst.Model
Imports Polst.BusinessLogic.Pages
Imports Telerik.Web.UI
Imports System.Data
Imports System.Web.UI.WebControls


Partial Class Apps_Reports_FormsEnteredByUser
    Inherits VBBasePage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If Not Page.IsPostBack Then

                Dim us As New UserProvider

                ddlUsers.DataSource = us.GetAllUsers
                ddlUsers.DataTextField = "fullname"
                ddlUsers.DataValueField = "userid"
                ddlUsers.DataBind()

                ' The item is inserted after DataBind, which replaces the list's items. Its empty
                ' value is what BindData passes on to the provider when All Users is chosen.
                ddlUsers.Items.Insert(0, New ListItem("All Users", ""))

                Dim u As User = SessionVars.CurrentUser
                Dim savedSearch As AdvancedSearchItem

                If u.Role.ToLower <> "admin" Then
                    ' A non-admin missing from the list is appended, so that the FindByValue on
                    ' the next line cannot return Nothing.
                    If ddlUsers.Items.FindByValue(CType(u, AspnetUser).UserID.ToString) Is Nothing Then ddlUsers.Items.Add(New ListItem(u.FullName, CType(u, AspnetUser).UserID.ToString))
                    ddlUsers.Items.FindByValue(CType(u, AspnetUser).UserID.ToString).Selected = True
                    ' Disabling the list keeps a non-admin's reports tied to their own user ID on
                    ' every later rebind.
                    ddlUsers.Enabled = False
                Else
                    ddlUsers.Enabled = True
                End If

                ' The rid parameter comes from the back URL that btnlView_Click stores, so the
                ' filters are restored only when returning from a form view.
                If Not IsNothing(Request.Params("rid")) Then
                    savedSearch = SessionVars.LastAdvancedSearch

                    ' If the saved user is no longer in the list, the selection made above is left
                    ' unchanged.
                    Dim lItem As ListItem = ddlUsers.Items.FindByValue(savedSearch.ReportUserIDToGet)
                    If Not lItem Is Nothing Then lItem.Selected = True
                    txtDaysToGet.Text = CStr(savedSearch.ReportDaysToGet)
                End If

                ' The data is bound only on the first request; postbacks rebind through the event
                ' handlers below.
                BindData()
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

    Private Sub BindData()
        Try
            Dim rp As New ReportProvider
            ' A non-numeric day count makes CInt throw, and the Catch below shows the error in
            ' lblMessage.
            Dim dt As DataTable = rp.GetFormsEnteredByUser(ddlUsers.SelectedValue, CInt(txtDaysToGet.Text))
            ' Paging and filtering are switched back on here because ExportToWord_Click turns them
            ' off.
            RadGrid1.AllowPaging = True
            RadGrid1.ShowFooter = False
            RadGrid1.AllowFilteringByColumn = True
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

    Protected Sub ddlUsers_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlUsers.SelectedIndexChanged
        BindData()
    End Sub

    Protected Sub RadGrid1_ItemCommand(ByVal source As Object, ByVal e As GridCommandEventArgs) Handles RadGrid1.ItemCommand
        BindData()
    End Sub

    Protected Sub btnDaysToGet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDaysToGet.Click
        BindData()
    End Sub

    Protected Sub ExportToWord_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportToWord.Click
        Dim rp As New ReportProvider
        Dim dt As DataTable = rp.GetFormsEnteredByUser(ddlUsers.SelectedValue, CInt(txtDaysToGet.Text))
        RadGrid1.ShowFooter = True
        RadGrid1.AllowPaging = False
        ' Column index 5 is hidden only in the exported document. Nothing here sets it visible
        ' again.
        RadGrid1.Columns(5).Visible = False
        RadGrid1.AllowFilteringByColumn = False
        RadGrid1.DataSource = dt
        RadGrid1.DataBind()

        ' now export to Word
        RadGrid1.MasterTableView.ExportToWord()
    End Sub

    ''' <summary>
    ''' CommandArgument holds the participant ID and CommandName holds the integer passed to
    ''' RedirectToPolstFormView.
    ''' </summary>
    Protected Sub btnlView_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim b As LinkButton = CType(sender, LinkButton)
        Dim savedSearch As New AdvancedSearchItem
        savedSearch.BackButtonText = "Back to Report"
        ' rid=1 in this URL is what makes Page_Load restore the saved user and day count.
        savedSearch.NavigateBackURL = "~/Apps/Reports/FormsEnteredByUser.aspx?rid=1"
        savedSearch.ReportDaysToGet = CInt(txtDaysToGet.Text)
        savedSearch.ReportUserIDToGet = ddlUsers.SelectedValue
        SessionVars.LastAdvancedSearch = savedSearch

        Dim pp As New ParticipantProvider
        Dim ps As Participant = pp.GetParticipant(Integer.Parse(b.CommandArgument))
        RedirectToPolstFormView(ps, CInt(b.CommandName))
    End Sub

    ''' <summary>
    ''' The footer is shown only during export. Its tcUsername cell is widened to span every column,
    ''' and every cell after it is removed. For example, with 8 footer cells and tcUsername at index
    ''' 2, the loop removes 5 cells and leaves 3.
    ''' </summary>
    Protected Sub RadGrid1_ItemCreated(ByVal sender As Object, ByVal e As GridItemEventArgs)
        If e.Item.ItemType = GridItemType.Footer Then
            Dim footeritem As GridFooterItem = CType(e.Item, GridFooterItem)
            Dim Colcount As Integer = RadGrid1.Columns.Count
            footeritem("tcUsername").ColumnSpan = Colcount

            Dim colIndex As Integer = footeritem.Cells.GetCellIndex(footeritem("tcUsername"))

            Do While footeritem.Cells.Count > colIndex + 1
                footeritem.Cells.RemoveAt(colIndex + 1)
            Loop
        End If
    End Sub
End Class
