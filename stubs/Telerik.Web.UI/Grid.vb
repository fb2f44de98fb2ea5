' Stand-in for Telerik.Web.UI, a commercial library that no registry here serves. It holds only the
' members that this project calls or that its markup declares, and does their work for real: the
' grid renders its rows, pages and filters them, keeps them across postbacks, raises ItemCreated and
' ItemCommand, and exports itself to Word.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Telerik.Web.UI

    ''' <summary>
    ''' Telerik's grid has more item types and marks every second data row AlternatingItem; here
    ''' each data row is Item, so a handler that checks for Item alone sees all of them.
    ''' </summary>
    Public Enum GridItemType
        Header
        FilteringItem
        Item
        Footer
        Pager
    End Enum

    Public Delegate Sub GridCommandEventHandler(ByVal source As Object, ByVal e As GridCommandEventArgs)
    Public Delegate Sub GridItemEventHandler(ByVal sender As Object, ByVal e As GridItemEventArgs)
    Public Delegate Sub GridPageChangedEventHandler(ByVal source As Object, ByVal e As GridPageChangedEventArgs)

    Public Class GridCommandEventArgs
        Inherits CommandEventArgs

        Public Sub New(ByVal item As GridItem, ByVal e As CommandEventArgs)
            MyBase.New(e)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As GridItem
    End Class

    Public Class GridItemEventArgs
        Inherits EventArgs

        Public Sub New(ByVal item As GridItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As GridItem
    End Class

    Public Class GridPageChangedEventArgs
        Inherits EventArgs

        Public Sub New(ByVal newPageIndex As Integer)
            Me.NewPageIndex = newPageIndex
        End Sub

        Public ReadOnly Property NewPageIndex As Integer
    End Class

    ''' <summary>
    ''' A column of the grid. UniqueName falls back to DataField; a column with a DataField gets a
    ''' filter box in the filter row.
    ''' </summary>
    Public MustInherit Class GridColumn
        Private _uniqueName As String

        Public Property HeaderText As String
        Public Property DataField As String = ""
        Public Property DataFormatString As String = "{0}"
        Public Property Visible As Boolean = True

        Public Property UniqueName As String
            Get
                Return If(_uniqueName, DataField)
            End Get
            Set(ByVal value As String)
                _uniqueName = value
            End Set
        End Property

        ''' <summary>The column's value in a row as text: what a bound cell shows and a filter reads.</summary>
        Friend Function GetText(ByVal row As DataRowView) As String
            Return String.Format(DataFormatString, row(DataField))
        End Function

        Friend MustOverride Sub InitializeCell(ByVal cell As TableCell, ByVal item As GridItem)
    End Class

    Public Class GridBoundColumn
        Inherits GridColumn

        Friend Overrides Sub InitializeCell(ByVal cell As TableCell, ByVal item As GridItem)
            If item.ItemType = GridItemType.Item Then cell.Text = HttpUtility.HtmlEncode(GetText(item.DataItem))
        End Sub
    End Class

    Public Class GridTemplateColumn
        Inherits GridColumn

        <PersistenceMode(PersistenceMode.InnerProperty), TemplateContainer(GetType(GridItem))>
        Public Property ItemTemplate As ITemplate

        <PersistenceMode(PersistenceMode.InnerProperty), TemplateContainer(GetType(GridItem))>
        Public Property FooterTemplate As ITemplate

        Friend Overrides Sub InitializeCell(ByVal cell As TableCell, ByVal item As GridItem)
            If item.ItemType = GridItemType.Item AndAlso ItemTemplate IsNot Nothing Then ItemTemplate.InstantiateIn(cell)
            If item.ItemType = GridItemType.Footer AndAlso FooterTemplate IsNot Nothing Then FooterTemplate.InstantiateIn(cell)
        End Sub
    End Class

    Public Class GridColumnCollection
        Inherits Collection(Of GridColumn)
    End Class

    ''' <summary>
    ''' A row of the grid. Its cells can be found by their column's UniqueName, and a command raised
    ''' inside it reaches the grid as a GridCommandEventArgs.
    ''' </summary>
    Public Class GridItem
        Inherits TableRow
        Implements INamingContainer, IDataItemContainer

        Private ReadOnly _cells As New Dictionary(Of String, TableCell)

        Public Sub New(ByVal itemType As GridItemType, Optional ByVal dataItem As DataRowView = Nothing, Optional ByVal index As Integer = -1)
            Me.ItemType = itemType
            Me.DataItem = dataItem
            DataItemIndex = index
        End Sub

        Public ReadOnly Property ItemType As GridItemType
        Public ReadOnly Property DataItem As Object Implements IDataItemContainer.DataItem
        Public ReadOnly Property DataItemIndex As Integer Implements IDataItemContainer.DataItemIndex, IDataItemContainer.DisplayIndex

        Default Public ReadOnly Property Item(ByVal uniqueName As String) As TableCell
            Get
                Return _cells(uniqueName)
            End Get
        End Property

        Friend Sub AddCell(ByVal uniqueName As String, ByVal cell As TableCell)
            Cells.Add(cell)
            If uniqueName <> "" Then _cells(uniqueName) = cell
        End Sub

        Protected Overrides Function OnBubbleEvent(ByVal source As Object, ByVal args As EventArgs) As Boolean
            If Not TypeOf args Is CommandEventArgs Then Return False
            RaiseBubbleEvent(Me, New GridCommandEventArgs(Me, CType(args, CommandEventArgs)))
            Return True
        End Function
    End Class

    Public Class GridFooterItem
        Inherits GridItem

        Public Sub New()
            MyBase.New(GridItemType.Footer)
        End Sub
    End Class

    ''' <summary>The grid's table: its columns, its paging and its export.</summary>
    Public Class GridTableView
        Private ReadOnly _grid As RadGrid

        Friend Sub New(ByVal grid As RadGrid)
            _grid = grid
        End Sub

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Columns As New GridColumnCollection

        ' The stand-in neither sorts nor groups, so these stay empty.
        Public ReadOnly Property SortExpressions As New ArrayList
        Public ReadOnly Property GroupByExpressions As New ArrayList

        Public Property CurrentPageIndex As Integer
            Get
                Return _grid.CurrentPageIndex
            End Get
            Set(ByVal value As Integer)
                _grid.CurrentPageIndex = value
            End Set
        End Property

        Public ReadOnly Property PageCount As Integer
            Get
                Return _grid.PageCount
            End Get
        End Property

        ''' <summary>Sends the grid, as it is set when the page renders, as a Word document.</summary>
        Public Sub ExportToWord()
            _grid.Exporting = True
        End Sub
    End Class

    ''' <summary>
    ''' A grid over a DataTable. It keeps the table, the page index and the filters in view state, so
    ''' its items, and the LinkButtons in them, are there again on a postback. A pager or filter
    ''' command raises ItemCommand first, then shows the new page or filter.
    ''' </summary>
    <ParseChildren(True), PersistChildren(False)>
    Public Class RadGrid
        Inherits WebControl
        Implements INamingContainer

        Public Event ItemCommand As GridCommandEventHandler
        Public Event ItemCreated As GridItemEventHandler
        Public Event PageIndexChanged As GridPageChangedEventHandler

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
            MasterTableView = New GridTableView(Me)
        End Sub

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property MasterTableView As GridTableView

        Public Property DataSource As Object

        ' The stand-in makes no columns of its own; the markup sets this False, as the real grid needs.
        Public Property AutoGenerateColumns As Boolean

        Friend Property Exporting As Boolean

        Public ReadOnly Property Columns As GridColumnCollection
            Get
                Return MasterTableView.Columns
            End Get
        End Property

        Public Property AllowPaging As Boolean
            Get
                Return CBool(If(ViewState("AllowPaging"), False))
            End Get
            Set(ByVal value As Boolean)
                ViewState("AllowPaging") = value
            End Set
        End Property

        Public Property AllowFilteringByColumn As Boolean
            Get
                Return CBool(If(ViewState("AllowFilteringByColumn"), False))
            End Get
            Set(ByVal value As Boolean)
                ViewState("AllowFilteringByColumn") = value
            End Set
        End Property

        Public Property ShowFooter As Boolean
            Get
                Return CBool(If(ViewState("ShowFooter"), False))
            End Get
            Set(ByVal value As Boolean)
                ViewState("ShowFooter") = value
            End Set
        End Property

        Public Property PageSize As Integer
            Get
                Return CInt(If(ViewState("PageSize"), 10))
            End Get
            Set(ByVal value As Integer)
                ViewState("PageSize") = value
            End Set
        End Property

        Public Property CurrentPageIndex As Integer
            Get
                Return CInt(If(ViewState("CurrentPageIndex"), 0))
            End Get
            Set(ByVal value As Integer)
                ViewState("CurrentPageIndex") = value
            End Set
        End Property

        Friend ReadOnly Property PageCount As Integer
            Get
                Return PageCountOf(ShownRows().Count)
            End Get
        End Property

        Private Function PageCountOf(ByVal rowCount As Integer) As Integer
            Return If(AllowPaging, Math.Max(1, CInt(Math.Ceiling(rowCount / PageSize))), 1)
        End Function

        ' Column UniqueName to the text that the column's values must hold, while filtering is allowed.
        Private ReadOnly Property Filters As Hashtable
            Get
                Return If(CType(ViewState("Filters"), Hashtable), New Hashtable)
            End Get
        End Property

        Public Overrides Sub DataBind()
            ' Only a DataTable is taken here, and any other DataSource fails the cast, while
            ' Telerik's grid also binds a DataSet, a DataView or a list.
            ViewState("Rows") = CType(DataSource, DataTable)
            Rebind()
        End Sub

        ''' <summary>Makes the items again from the kept rows.</summary>
        Public Sub Rebind()
            ChildControlsCreated = False
            EnsureChildControls()
        End Sub

        Private Function ShownRows() As List(Of DataRowView)
            Dim shown As New List(Of DataRowView)
            If ViewState("Rows") Is Nothing Then Return shown
            For Each row As DataRowView In CType(ViewState("Rows"), DataTable).DefaultView
                ' A filter here is always a case-insensitive substring match on the column's
                ' formatted text, so "smi" keeps "Smith"; Telerik's grid applies the filter
                ' function chosen for each column instead, such as EqualTo or StartsWith.
                If Not AllowFilteringByColumn OrElse Columns.All(Function(c) Filters(c.UniqueName) Is Nothing OrElse
                                   c.GetText(row).IndexOf(CStr(Filters(c.UniqueName)), StringComparison.OrdinalIgnoreCase) >= 0) Then shown.Add(row)
            Next
            Return shown
        End Function

        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            MyBase.LoadViewState(savedState)
            ChildControlsCreated = False
        End Sub

        Protected Overrides Sub CreateChildControls()
            Controls.Clear()
            Dim table As New Table With {.GridLines = GridLines.Both, .CellPadding = 3}
            Controls.Add(table)
            AddItem(table, New GridItem(GridItemType.Header))
            If AllowFilteringByColumn Then AddItem(table, New GridItem(GridItemType.FilteringItem))
            Dim shown As List(Of DataRowView) = ShownRows()
            Dim pages As Integer = PageCountOf(shown.Count)
            CurrentPageIndex = Math.Max(0, Math.Min(CurrentPageIndex, pages - 1))
            Dim first As Integer = If(AllowPaging, CurrentPageIndex * PageSize, 0)
            Dim count As Integer = If(AllowPaging, Math.Min(PageSize, shown.Count - first), shown.Count)
            ' When no row is shown, this adds no item, leaving only the header, filter, footer and
            ' pager rows; Telerik's grid shows a no-records row in that case.
            For i As Integer = first To first + count - 1
                AddItem(table, New GridItem(GridItemType.Item, shown(i), i))
            Next
            If ShowFooter Then AddItem(table, New GridFooterItem)
            If AllowPaging Then AddItem(table, New GridItem(GridItemType.Pager), pages)
        End Sub

        ' A pager item gets a link to each of the pages.
        Private Sub AddItem(ByVal table As Table, ByVal item As GridItem, Optional ByVal pages As Integer = 0)
            item.ID = "i" & table.Rows.Count
            If item.ItemType = GridItemType.Pager Then
                Dim cell As New TableCell With {.ColumnSpan = Columns.Count}
                For page As Integer = 1 To pages
                    cell.Controls.Add(New LinkButton With {.ID = "p" & page, .Text = CStr(page), .CommandName = "Page",
                                                           .CommandArgument = CStr(page), .Enabled = page <> CurrentPageIndex + 1})
                    cell.Controls.Add(New LiteralControl(" "))
                Next
                item.AddCell("", cell)
            Else
                For Each column As GridColumn In Columns
                    Dim cell As TableCell = If(item.ItemType = GridItemType.Header, New TableHeaderCell With {.Text = column.HeaderText}, New TableCell)
                    cell.Visible = column.Visible
                    If item.ItemType = GridItemType.FilteringItem AndAlso column.DataField <> "" Then
                        Dim i As Integer = Columns.IndexOf(column)
                        cell.Controls.Add(New TextBox With {.ID = "f" & i, .Text = CStr(Filters(column.UniqueName))})
                        cell.Controls.Add(New Button With {.ID = "b" & i, .Text = "Filter", .CommandName = "Filter"})
                    End If
                    column.InitializeCell(cell, item)
                    item.AddCell(column.UniqueName, cell)
                Next
            End If
            table.Rows.Add(item)
            RaiseEvent ItemCreated(Me, New GridItemEventArgs(item))
            item.DataBind()
        End Sub

        Protected Overrides Function OnBubbleEvent(ByVal source As Object, ByVal args As EventArgs) As Boolean
            Dim e As GridCommandEventArgs = TryCast(args, GridCommandEventArgs)
            If e Is Nothing Then Return False
            ' The filter boxes are read before ItemCommand, whose handler may make the items again.
            Dim newFilters As New Hashtable
            For Each column As GridColumn In Columns
                Dim box As TextBox = TryCast(e.Item.FindControl("f" & Columns.IndexOf(column)), TextBox)
                If box IsNot Nothing AndAlso box.Text <> "" Then newFilters(column.UniqueName) = box.Text
            Next
            RaiseEvent ItemCommand(Me, e)
            If e.CommandName = "Page" Then
                Dim changed As New GridPageChangedEventArgs(CInt(e.CommandArgument) - 1)
                RaiseEvent PageIndexChanged(Me, changed)
                CurrentPageIndex = changed.NewPageIndex
                Rebind()
            ElseIf e.CommandName = "Filter" Then
                ViewState("Filters") = newFilters
                CurrentPageIndex = 0
                Rebind()
            End If
            Return True
        End Function

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            If Not Exporting Then
                MyBase.Render(writer)
                Return
            End If
            Dim html As New StringWriter
            MyBase.Render(New HtmlTextWriter(html))
            Dim response As HttpResponse = Page.Response
            ' The file name is fixed here, where Telerik's grid takes it from its
            ' ExportSettings.FileName.
            response.Clear()
            response.ContentType = "application/msword"
            response.AddHeader("Content-Disposition", "attachment;filename=RadGridExport.doc")
            response.Write("<html><body>" & html.ToString() & "</body></html>")
            response.End()
        End Sub
    End Class

    Public Delegate Sub AjaxRequestEventHandler(ByVal sender As Object, ByVal e As AjaxRequestEventArgs)

    Public Class AjaxRequestEventArgs
        Inherits EventArgs

        Public Sub New(ByVal argument As String)
            Me.Argument = argument
        End Sub

        Public ReadOnly Property Argument As String
    End Class

    ''' <summary>
    ''' Raises AjaxRequest for a postback aimed at it, __doPostBack(its UniqueID, argument), where the
    ''' real manager answers its client-side ajaxRequest(argument).
    ''' </summary>
    Public Class RadAjaxManager
        Inherits Control
        Implements IPostBackEventHandler

        Public Event AjaxRequest As AjaxRequestEventHandler

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            Page.ClientScript.GetPostBackEventReference(Me, "")
        End Sub

        Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            RaiseEvent AjaxRequest(Me, New AjaxRequestEventArgs(eventArgument))
        End Sub
    End Class

    ''' <summary>A pop-up window of the real library; no page here opens one, so it renders nothing.</summary>
    Public Class RadWindow
        Inherits Control
    End Class

    ''' <summary>
    ''' An empty control here, with no windows and no client script, where Telerik's manager renders
    ''' the windows it holds and the client functions that open them.
    ''' </summary>
    Public Class RadWindowManager
        Inherits Control
    End Class

End Namespace
