Imports System.Web.UI.WebControls
Imports Polst.Model
Imports Polst.BusinessLogic
Imports Polst.BusinessLogic.Pages

Public Class Apps_Reports_FormsUploadedByUser
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Control fields matched to the page markup by ID. WithEvents is what lets the Handles clauses
    ''' below bind to the dropdown, the button, the export link and the grid.
    ''' </summary>
    Protected WithEvents RadAjaxManager1 As Global.Telerik.Web.UI.RadAjaxManager
    Protected WithEvents ddlUsers As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtDaysToGet As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnDaysToGet As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ExportToWord As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents rfvDaysToGet As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents rvDaysToGet As Global.System.Web.UI.WebControls.RangeValidator
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents RadGrid1 As Global.Telerik.Web.UI.RadGrid
    Protected WithEvents pnlGrid As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlForm As Global.System.Web.UI.WebControls.Panel

    ''' <summary>
    ''' The dropdown is filled and the grid first bound only on the initial GET. Later requests rely
    ''' on the control handlers below to call BindData.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If Not Page.IsPostBack Then

                'Users dropdown
                'Populate Users dropdown         
                Dim up As New UserProvider
                ddlUsers.DataSource = up.GetAllUsers
                ddlUsers.DataTextField = "fullname"
                ddlUsers.DataValueField = "userid"
                ddlUsers.DataBind()
                ' Inserted after DataBind, which would otherwise clear it. Its empty value becomes
                ' the user argument BindData sends to GetFormsUploadedByUser.
                ddlUsers.Items.Insert(0, New ListItem("All Users", ""))

                'Select the value in the dropdown list for the user  
                'Disable dropdown for standard users   
                Dim currentUser As User = SessionVars.CurrentUser
                ' For non-admin roles, the comparison is case-insensitive through ToLower. The
                ' user's own ID is added to the list when absent so the following FindByValue is
                ' never Nothing, then it is selected and the list is locked. A session user that
                ' is not an AspnetUser makes the cast throw, and the general catch handles that.
                If currentUser.Role.ToLower <> "admin" Then
                    If ddlUsers.Items.FindByValue(CType(currentUser, AspnetUser).UserID.ToString) Is Nothing Then ddlUsers.Items.Add(New ListItem(currentUser.FullName, CType(currentUser, AspnetUser).UserID.ToString))
                    ddlUsers.Items.FindByValue(CType(currentUser, AspnetUser).UserID.ToString).Selected = True
                    ddlUsers.Enabled = False
                Else
                    ddlUsers.Enabled = True
                End If

                ' BindData itself turns the footer off, so no separate ShowFooter step is needed
                ' before it.
                BindData()
            End If
        Catch tae As Threading.ThreadAbortException
            'do nothing
        Catch ex As Exception
            lblMessage.Visible = True
            lblMessage.Text = "Error: " & ex.Message
            Dim errorHandler As New ErrorHandler
            errorHandler.SendErrorEmail(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fetches forms uploaded for the selected user value and the days text as typed, and binds
    ''' them to RadGrid1. It switches filtering and paging back on and the footer off, which undoes
    ''' what ExportToWord_Click sets.
    ''' </summary>
    Private Sub BindData()
        Try
            Dim reportProvider As New ReportProvider
            Dim dtData As DataTable = reportProvider.GetFormsUploadedByUser(ddlUsers.SelectedValue, txtDaysToGet.Text)
            RadGrid1.ShowFooter = False
            RadGrid1.AllowFilteringByColumn = True
            RadGrid1.AllowPaging = True
            RadGrid1.DataSource = dtData
            RadGrid1.DataBind()
        Catch tae As Threading.ThreadAbortException
            'do nothing
        Catch ex As Exception
            lblMessage.Visible = True
            lblMessage.Text = "Error: " & ex.Message
            Dim errorHandler As New ErrorHandler
            errorHandler.SendErrorEmail(ex)
        End Try
    End Sub

    Protected Sub ddlUsers_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlUsers.SelectedIndexChanged
        BindData()
    End Sub

    ''' <summary>
    ''' Grid commands such as paging and filtering refetch and rebind, since rows reach the grid
    ''' only by setting DataSource and calling DataBind here.
    ''' </summary>
    Protected Sub RadGrid1_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs) Handles RadGrid1.ItemCommand
        BindData()
    End Sub

    Protected Sub btnDaysToGet_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDaysToGet.Click
        BindData()
    End Sub

    ''' <summary>
    ''' Runs the same query, turns the footer on, and turns filtering and paging off so all rows
    ''' export in one table. It hides the column at index 3 and then sends the grid out as a Word
    ''' document. A later BindData restores the normal view.
    ''' </summary>
    Protected Sub ExportToWord_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportToWord.Click
        Dim reportProvider As New ReportProvider
        Dim dtData As DataTable = reportProvider.GetFormsUploadedByUser(ddlUsers.SelectedValue, txtDaysToGet.Text)
        RadGrid1.ShowFooter = True
        RadGrid1.AllowFilteringByColumn = False
        RadGrid1.AllowPaging = False
        RadGrid1.Columns(3).Visible = False
        RadGrid1.DataSource = dtData
        RadGrid1.DataBind()
        RadGrid1.MasterTableView.ExportToWord()
    End Sub

    ''' <summary>
    ''' Acts only on the footer row, which appears only during export. The tcUsername cell is
    ''' stretched to span RadGrid1.Columns.Count and every cell after it is dropped. Example: with
    ''' tcUsername at index 0 of 4 cells, three removals at index 1 leave just that one cell.
    ''' </summary>
    Protected Sub RadGrid1_ItemCreated(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridItemEventArgs)
        If e.Item.ItemType = Telerik.Web.UI.GridItemType.Footer Then
            Dim footer As Telerik.Web.UI.GridFooterItem = e.Item

            'Set the span to overlap the other cells, to the end of the table
            Dim span As Integer = RadGrid1.Columns.Count
            footer("tcUsername").ColumnSpan = span

            'Remove the cells to the right of the footer information cell
            Dim cellIndex As Integer = footer.Cells.GetCellIndex(footer("tcUsername"))
            ' Removing at cellIndex + 1 slides the following cell into that slot, so the loop ends
            ' when tcUsername is last.
            While footer.Cells.Count > cellIndex + 1
                footer.Cells.RemoveAt(cellIndex + 1)
            End While
        End If
    End Sub

End Class
