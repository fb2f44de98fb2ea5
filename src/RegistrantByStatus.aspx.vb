Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Polst.Model
Imports Polst.Model.POLSTForm
Imports Telerik.Web.UI

Partial Class Apps_Reports_RegistrantByStatus
    Inherits VBBasePage


    '*****************************************************************************
    '  Event:    Page Load
    '  Abstract: When the page loads, bind the data. 
    '
    '*****************************************************************************
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Errors are shown in lblMessage and emailed rather than rethrown, so the page still
        ' renders.
        Try

            ' The radio list and grid are set up only on the first request; on postbacks the list
            ' keeps its items and selection, and the grid is rebound by the event handlers
            ' instead.
            If Not Page.IsPostBack Then

                Dim lPolstProvider As New Polst.BusinessLogic.PolstFormProvider()
                ' bind the Status radio buttons

                rblStatusOptions.DataSource = lPolstProvider.GetRegistryFormStatusList
                rblStatusOptions.DataTextField = "rformstatus"
                rblStatusOptions.DataValueField = "rformstatusid"
                rblStatusOptions.DataBind()
                ' These extras are added after DataBind, which would otherwise clear them. Their
                ' negative values are sent unchanged to GetParticipantByStatusList as the status
                ' ID, next to the real rformstatusid values.
                rblStatusOptions.Items.Add(New ListItem("All Forms", "-1"))
                rblStatusOptions.Items.Add(New ListItem("No Active Froms", "-3"))
                rblStatusOptions.Items.Add(New ListItem("No Forms Assigned", "-2"))
                Dim lItem As ListItem


                ' A "rid" parameter marks a return from the form view, because btnlView_Click sets
                ' the back URL with rid=1. The status that was chosen earlier is then reselected
                ' from the search saved in the session.
                If Not IsNothing(Request.Params("rid")) Then

                    Dim lAdvancedSearchItem As AdvancedSearchItem
                    lAdvancedSearchItem = Polst.BusinessLogic.Pages.SessionVars.LastAdvancedSearch
                    lItem = rblStatusOptions.Items.FindByValue(CType(lAdvancedSearchItem.PolstFormsFormStatusValue, String))
                    If Not lItem Is Nothing Then lItem.Selected = True
                Else
                    ' On a fresh visit, the list item whose value matches the Created status is
                    ' selected by default. If no item matches, nothing is selected.
                    lItem = rblStatusOptions.Items.FindByValue(CType(POLSTForm.Registry_Form_Status.Created, String))

                    If Not lItem Is Nothing Then lItem.Selected = True
                End If

                ' BindData reads rblStatusOptions.SelectedValue, so a selection has to be made
                ' before this call.
                BindData()
            End If
        Catch tae As Threading.ThreadAbortException
            'eat this exception caused by a redirect
        Catch ex As Exception
            ' The same handling is used in BindData, so a failed load and a failed bind look alike
            ' to the user.
            lblMessage.Visible = True
            lblMessage.Text = "Error: " & ex.Message
            'Send email
            Dim errEmailer As New Polst.BusinessLogic.ErrorHandler
            errEmailer.SendErrorEmail(ex)
        End Try

    End Sub

    '*****************************************************************************
    '  Procedure:  BindData
    '  Arguments:  None
    '  Returns:    Nothing
    '  Abstract: Binds the Radgrid with the statusid
    '
    '*****************************************************************************
    Private Sub BindData()
        Try

            Dim lReportProvider As New Polst.BusinessLogic.ReportProvider
            ' The selected value, including the negative extras, is converted to Integer and
            ' passed straight to the report query.
            Dim lTable As DataTable = lReportProvider.GetParticipantByStatusList(CType(rblStatusOptions.SelectedValue, Integer))

            ' The grid keeps its settings across postbacks, and the Word export turns these three
            ' off. Each bind therefore restores the on-screen view: no footer, with filtering and
            ' paging on.
            RadGrid1.ShowFooter = False
            RadGrid1.AllowFilteringByColumn = True
            RadGrid1.AllowPaging = True

            RadGrid1.DataSource = lTable
            RadGrid1.DataBind()


        Catch tae As Threading.ThreadAbortException
            'eat this exception caused by a redirect
        Catch ex As Exception
            lblMessage.Visible = True
            lblMessage.Text = "Error: " & ex.Message
            'Send email
            Dim errEmailer As New Polst.BusinessLogic.ErrorHandler
            errEmailer.SendErrorEmail(ex)
        End Try
    End Sub

    '*****************************************************************************
    '  Control:    RadGrid1
    '  Event:      RadGrid1_ItemCommand
    '  Abstract:   ReBind the grid
    ' 
    '*****************************************************************************
    Protected Sub RadGrid1_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs) Handles RadGrid1.ItemCommand
        ' Rebind the data
        BindData()
    End Sub

    '*****************************************************************************
    '  Control:    ExportToWord
    '  Event:      ExportToWord_Click
    '  Abstract:   Export just this grid to Word
    ' 
    '*****************************************************************************
    Protected Sub ExportToWord_Click(sender As Object, e As EventArgs) Handles ExportToWord.Click
        Dim lReportProvider As New Polst.BusinessLogic.ReportProvider
        Dim lTable As DataTable = lReportProvider.GetParticipantByStatusList(CType(rblStatusOptions.SelectedValue, Integer))
        ' For the export, paging and filtering are turned off so the whole table goes into the
        ' document, not just the current page or filtered rows. The footer is turned on and laid
        ' out by RadGrid1_ItemCreated.
        RadGrid1.ShowFooter = True
        RadGrid1.AllowFilteringByColumn = False
        RadGrid1.AllowPaging = False


        RadGrid1.DataSource = lTable
        RadGrid1.DataBind()

        ' The grid was rebound just above with these settings, and only the master table view is
        ' exported.
        RadGrid1.MasterTableView.ExportToWord()
    End Sub

    '*****************************************************************************
    '  Control:     btnlView
    '  Event:       btn Click
    '  Abstract:    redirect to the POLST form view
    '
    '*****************************************************************************
    Protected Sub btnlView_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The button comes from a grid row. Its CommandArgument holds the participant ID, and its
        ' CommandName is converted to Integer and passed to RedirectToPolstFormView.
        Dim lbtn As LinkButton = CType(sender, LinkButton)

        Dim lAdvancedSearchItem As AdvancedSearchItem
        lAdvancedSearchItem = New AdvancedSearchItem
        lAdvancedSearchItem.BackButtonText = "Back to Report"
        ' rid=1 makes Page_Load take the restore branch when the user comes back.
        lAdvancedSearchItem.NavigateBackURL = "~/Apps/Reports/RegistrantByStatus.aspx?rid=1"
        lAdvancedSearchItem.PolstFormsFormStatusValue = CType(rblStatusOptions.SelectedValue, Int32)
        ' The search is saved in the session before the redirect, because the report page reads it
        ' back on return.
        Polst.BusinessLogic.Pages.SessionVars.LastAdvancedSearch = lAdvancedSearchItem

        Dim p As Participant
        Dim lPProvider As New Polst.BusinessLogic.ParticipantProvider
        p = lPProvider.GetParticipant(Integer.Parse(lbtn.CommandArgument))

        RedirectToPolstFormView(p, CType(lbtn.CommandName, Integer))
    End Sub

    Protected Sub RadGrid1_ItemCreated(sender As Object, e As Telerik.Web.UI.GridItemEventArgs)
        ' The footer is collapsed into one cell that spans the grid. The tcRegistryID cell gets a
        ' ColumnSpan equal to the column count, and every cell after it is removed. For example,
        ' with 7 cells and tcRegistryID at index 2, cells are removed at index 3 until 3 remain.
        If (e.Item.ItemType = Telerik.Web.UI.GridItemType.Footer) Then
            Dim gridFooterItem As GridFooterItem = CType(e.Item, GridFooterItem)
            Dim columnCount As Integer = Me.RadGrid1.Columns.Count
            gridFooterItem("tcRegistryID").ColumnSpan = columnCount
            Dim cellIndex As Integer = gridFooterItem.Cells.GetCellIndex(gridFooterItem("tcRegistryID"))
            While (gridFooterItem.Cells.Count > cellIndex + 1)
                gridFooterItem.Cells.RemoveAt(cellIndex + 1)
            End While
        End If
    End Sub

    ''' <summary>
    ''' Changing the status reloads the grid with the participants for the new selection.
    ''' </summary>
    Protected Sub rblStatusOptions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rblStatusOptions.SelectedIndexChanged
        ' rebind the data for the selected ID
        BindData()
    End Sub
End Class
