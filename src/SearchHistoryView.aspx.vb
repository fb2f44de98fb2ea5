Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Polst.Model
Imports Polst.BusinessLogic
Imports Polst.Model.POLSTForm
Imports Telerik.Web.UI
Imports Polst.BusinessLogic.Pages

Partial Class Apps_Reports_SearchHistoryView
    Inherits System.Web.UI.Page

    '*****************************************************************************
    '  Event:    Page Load
    '  Abstract: When the page loads, bind the data. 
    '
    '*****************************************************************************
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If Not IsPostBack Then
                If Request.Params("shid") IsNot Nothing Then
                    BindGrid()
                End If

            End If
        Catch tae As Threading.ThreadAbortException
            'eat this exception caused by a redirect
        Catch ex As Exception
            lblMessage.Visible = True
            lblMessage.Text = "Error: " & ex.Message
            'Send email
            Dim errEmailer As New ErrorHandler
            errEmailer.SendErrorEmail(ex)
        End Try
    End Sub


    '*****************************************************************************
    '  Procedure:  BindGrid
    '  Arguments:  None
    '  Returns:    Nothing
    '  Abstract: Binds the Radgrid 
    '
    '*****************************************************************************
    Private Sub BindGrid()
        Dim lReportProvider As New ReportProvider
        Dim lSearchHistoryItem As SearchHistoryItem

        lSearchHistoryItem = lReportProvider.GetSearchHistoryItem(CType(Request.Params("shid"), Integer))

        lblFirstName.Text = lSearchHistoryItem.FirstName
        lblLastName.Text = lSearchHistoryItem.LastName
        lblMiddleName.Text = lSearchHistoryItem.MiddleName
        lblRegistryID.Text = lSearchHistoryItem.RegistryID
        lblBirthDay.Text = CType(IIf(lSearchHistoryItem.BirthDay = String.Empty, "__ ", lSearchHistoryItem.BirthDay), String)
        lblBirthMonth.Text = CType(IIf(lSearchHistoryItem.BirthMonth = String.Empty, "__ ", lSearchHistoryItem.BirthMonth), String)
        lblBirthYear.Text = CType(IIf(lSearchHistoryItem.BirthYear = String.Empty, "__", lSearchHistoryItem.BirthYear), String)
        lblAge.Text = lSearchHistoryItem.ApproxAge
        lblGender.Text = lSearchHistoryItem.GenderID
        lblSSN.Text = lSearchHistoryItem.SSN
        lblAddress.Text = lSearchHistoryItem.Address
        lblCity.Text = lSearchHistoryItem.City
        lblCounty.Text = lSearchHistoryItem.County
        lblState.Text = lSearchHistoryItem.State
        lblZip.Text = lSearchHistoryItem.Zip

        ' Bind the Radgrid
        RadGrid1.DataSource = lSearchHistoryItem.SearchResults.Tables(0)
        RadGrid1.DataBind()
    End Sub

    '*****************************************************************************
    '  Procedure:  ExtractPolstFormID
    '  Arguments:  Value from the radgrid
    '  Returns:    Integer
    '  Abstract: The value from the radgrid is converted to an Integer for
    '            the Polst Form ID 
    '
    '*****************************************************************************
    Public Function ExtractPolstFormID(ByVal PFormID As Object) As Integer
        If IsDBNull(PFormID) Then
            Return 0
        Else
            Return Integer.Parse(PFormID.ToString)
        End If
    End Function

    '*****************************************************************************
    '  Control:    RadGrid1
    '  Event:      RadGrid1_ItemCommand
    '  Abstract:   ReBind the grid
    ' 
    '*****************************************************************************
    Protected Sub RadGrid1_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs) Handles RadGrid1.ItemCommand
        Try

            ' Rebind the data

            BindGrid()
        Catch tae As Threading.ThreadAbortException
            'eat this exception caused by a redirect
        Catch ex As Exception
            lblMessage.Visible = True
            lblMessage.Text = "Error: " & ex.Message
            'Send email
            Dim errEmailer As New ErrorHandler
            errEmailer.SendErrorEmail(ex)
        End Try
    End Sub

    '*****************************************************************************
    '  Control:    RadAjaxManager1
    '  Event:      AjaxRequest
    '  Abstract:   handling the events fired by the RadAjaxManager control
    '              When argument is
    '              "Rebind" - the grid is simply rebound and the newst data are displayed.
    '              "RebindAndNavigate" - moves to the last page and rebinds the grid.
    '
    '*****************************************************************************
    Protected Sub RadAjaxManager1_AjaxRequest(ByVal sender As Object, ByVal e As Telerik.Web.UI.AjaxRequestEventArgs) Handles RadAjaxManager1.AjaxRequest
        If (e.Argument = "Rebind") Then
            RadGrid1.MasterTableView.SortExpressions.Clear()
            RadGrid1.MasterTableView.GroupByExpressions.Clear()
            RadGrid1.Rebind()
        ElseIf (e.Argument = "RebindAndNavigate") Then
            RadGrid1.MasterTableView.SortExpressions.Clear()
            RadGrid1.MasterTableView.GroupByExpressions.Clear()
            RadGrid1.MasterTableView.CurrentPageIndex = RadGrid1.MasterTableView.PageCount - 1
            RadGrid1.Rebind()
        End If
    End Sub

    '*****************************************************************************
    '  Control:     RadGrid1_PageIndexChanged()
    '  Event:       Page Grid Change
    '  Abstract:    Resets the page index when the change event is triggered
    ' 
    '*****************************************************************************
    Protected Sub RadGrid1_PageIndexChanged(ByVal source As Object, ByVal e As GridPageChangedEventArgs) Handles RadGrid1.PageIndexChanged
        RadGrid1.CurrentPageIndex = e.NewPageIndex
        BindGrid()
    End Sub

End Class
