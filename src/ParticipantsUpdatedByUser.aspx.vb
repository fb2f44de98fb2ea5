Imports System.Data
Imports System.Web.UI.WebControls
Imports Polst.BusinessLogic.Pages
Imports Polst.BusinessLogic.Utility
Imports Polst.BusinessLogic
Imports Polst.Model

Partial Public Class Apps_Reports_ParticipantsUpdatedByUser
    Inherits VBBasePage

    'First time we are accessing the page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Any exception other than a thread abort is shown in lblMessage and also passed to
        ' ErrorHandler.SendErrorEmail.
        Try
            ' The list, its lock for non-admins and the first grid load run only on the initial
            ' GET; postbacks keep the list from view state.
            If Page.IsPostBack = False Then
                RadGrid1.ShowFooter = False


                Dim up As New UserProvider
                ddlUsers.DataSource = up.GetAllUsers
                ddlUsers.DataTextField = "fullname"
                ddlUsers.DataValueField = "userid"
                ddlUsers.DataBind()

                ' An empty value stands for "All Users" and goes unchanged to
                ' ParticipantsUpdatedByUser as the user filter.
                ddlUsers.Items.Insert(0, New ListItem("All Users", ""))

                Dim CurrentUser As User = SessionVars.CurrentUser

                'if the current user is not an admin, then set the value to that user and
                'disable the control.
                If CurrentUser.Role.ToLower <> "admin" Then
                    ' Non-admins are pinned to their own UserID; if GetAllUsers did not return
                    ' them, an item is added so the FindByValue on the next line cannot return
                    ' Nothing.
                    If ddlUsers.Items.FindByValue(CType(CurrentUser, AspnetUser).UserID.ToString) Is Nothing Then ddlUsers.Items.Add(New ListItem(CurrentUser.FullName, CType(CurrentUser, AspnetUser).UserID.ToString))
                    ddlUsers.Items.FindByValue(CType(CurrentUser, AspnetUser).UserID.ToString).Selected = True
                    ddlUsers.Enabled = False
                Else
                    ddlUsers.Enabled = True
                End If

                ' The rid parameter appears when returning through the NavigateBackURL saved in
                ' btnlView_Click, so the saved user and day count are restored.
                If Not IsNothing(Request.Params("rid")) Then

                    Dim sess As AdvancedSearchItem = SessionVars.LastAdvancedSearch
                    ' A saved user ID missing from the list yields Nothing here, and the current
                    ' selection stays.
                    Dim li As ListItem = ddlUsers.Items.FindByValue(sess.ReportUserIDToGet)
                    If Not li Is Nothing Then li.Selected = True
                    txtDaysToGet.Text = CStr(sess.ReportDaysToGet)

                End If

                ' We are accessing this page for the first time.
                BindData()


            End If
        Catch exc As System.Threading.ThreadAbortException

        Catch ex As Exception

            lblMessage.Visible = True
            lblMessage.Text = "Error: " & ex.Message

            ' Handles errors.
            Dim eh As New ErrorHandler
            eh.SendErrorEmail(ex)

        End Try

    End Sub


    ''' <summary>
    ''' Reloads the report from the current list value and day box and puts the grid back in
    ''' on-screen mode, undoing the footer, filter and paging changes from ExportToWord_Click.
    ''' </summary>
    Private Sub BindData()
        Try
            Dim fp As New ReportProvider
            ' CInt throws on a blank or non-numeric day count, and the Catch then shows the error
            ' in place of a grid.
            Dim frmsUpdated As DataTable = fp.ParticipantsUpdatedByUser(ddlUsers.SelectedValue, CInt(txtDaysToGet.Text))
            ' Binds the datagrid control.
            RadGrid1.ShowFooter = False
            RadGrid1.AllowFilteringByColumn = True
            RadGrid1.AllowPaging = True
            RadGrid1.DataSource = frmsUpdated
            RadGrid1.DataBind()

        Catch exc As System.Threading.ThreadAbortException

        Catch ex As Exception

            lblMessage.Visible = True
            lblMessage.Text = "Error: " & ex.Message

            Dim eh As New ErrorHandler
            eh.SendErrorEmail(ex)

        End Try
    End Sub


    Protected Sub ddlUsers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlUsers.SelectedIndexChanged
        BindData()

    End Sub

    ''' <summary>
    ''' The DataSource is not kept across postbacks, so every grid command such as paging or
    ''' filtering refetches the data.
    ''' </summary>
    Protected Sub RadGrid1_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs) Handles RadGrid1.ItemCommand
        BindData()
    End Sub

    Protected Sub btnDaysToGet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDaysToGet.Click
        BindData()
    End Sub

    ''' <summary>
    ''' Export view: the footer is shown and filtering and paging are off so all rows are written,
    ''' then the grid is rebound before ExportToWord.
    ''' </summary>
    Protected Sub ExportToWord_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportToWord.Click

        Dim fp As New ReportProvider
        Dim frmsUpdated As DataTable = fp.ParticipantsUpdatedByUser(ddlUsers.SelectedValue, CInt(txtDaysToGet.Text))

        RadGrid1.ShowFooter = True
        RadGrid1.AllowFilteringByColumn = False 'see http://www.telerik.com/community/forums/aspnet/how-to-hide-the-filtering-row-from-the-word-document.aspx
        RadGrid1.AllowPaging = False
        ' Here the view-button column is index 5, one lower than in the forms report.
        RadGrid1.Columns(5).Visible = False 'need to hide the column containing the view buttons
        RadGrid1.DataSource = frmsUpdated
        RadGrid1.DataBind()
        RadGrid1.MasterTableView.ExportToWord()

    End Sub

    ''' <summary>
    ''' CommandArgument holds the participant ID and CommandName the form type ID; the filters are
    ''' saved first so "Back to Report" can restore them.
    ''' </summary>
    Protected Sub btnlView_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim l As LinkButton = CType(sender, LinkButton)

        Dim sess As New AdvancedSearchItem
        sess.BackButtonText = "Back to Report"
        sess.NavigateBackURL = "~/Apps/Reports/ParticipantsUpdatedByUser.aspx?rid=1"
        sess.ReportDaysToGet = CInt(txtDaysToGet.Text)
        sess.ReportUserIDToGet = ddlUsers.SelectedValue

        SessionVars.LastAdvancedSearch = sess

        Dim pp As New ParticipantProvider
        Dim participant As Participant = pp.GetParticipant(Integer.Parse(l.CommandArgument))

        'redirect to polst form
        Dim participantPolstTypeID As Integer = -1
        ' An empty CommandName leaves the type ID at -1 instead of failing in CInt, e.g. for a row
        ' with no form type.
        If Not String.IsNullOrEmpty(l.CommandName) Then participantPolstTypeID = CInt(l.CommandName)
        RedirectToPolstFormView(participant, participantPolstTypeID)
    End Sub


    ''' <summary>
    ''' Merges the footer into one cell: tcUsername spans all grid columns and every later cell is
    ''' removed, e.g. tcUsername at index 1 of 7 cells leaves two cells.
    ''' </summary>
    Protected Sub RadGrid1_ItemCreated(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridItemEventArgs)

        If e.Item.ItemType <> Telerik.Web.UI.GridItemType.Footer Then Exit Sub

        Dim footerItem As Telerik.Web.UI.GridFooterItem = CType(e.Item, Telerik.Web.UI.GridFooterItem)
        Dim totalcolcount As Integer = RadGrid1.Columns.Count
        footerItem.Item("tcUsername").ColumnSpan = totalcolcount
        Dim cellindex As Integer = footerItem.Cells.GetCellIndex(footerItem.Item("tcUsername"))
        Do While footerItem.Cells.Count > cellindex + 1
            footerItem.Cells.RemoveAt(cellindex + 1)
        Loop
    End Sub


End Class
