' Builds the whole control tree of a client service-requests page when the framework initializes
' it. The tree holds a head with a title, a header panel, a form and a footer panel. The form
' holds a script manager, a five-item menu, a hidden error area and a paged, sortable, filterable
' grid. Each builder stores the control it creates in a base-class field, so the base page's code
' can reach it. The builders also wire the menu and grid events to handlers in that base class.
' Render order follows the order of the AddParsedSubObject calls, so moving a call moves that
' markup on the page.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class clientclientservicerequests_aspx
        Inherits ClientClientServiceRequests

        ''' <summary>
        ''' Sets the request's script timeout, which is counted in seconds, so a long-running
        ''' request is not cut off early.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returns a title whose only child is a literal, so the head built next can include it as
        ''' a parsed child.
        ''' </summary>
        Private Function BuildTitle() As HtmlTitle
            Dim pageTitle As New HtmlTitle()
            Dim parser As IParserAccessor = pageTitle
            parser.AddParsedSubObject(New LiteralControl(""))
            Return pageTitle
        End Function

        ''' <summary>
        ''' Stores the head in Head1 before setting its ID, so the base class sees the same instance
        ''' that gets rendered.
        ''' </summary>
        Private Function BuildHead() As HtmlHead
            Dim pageHead As New HtmlHead()
            Head1 = pageHead
            pageHead.ID = "Head1"
            Dim parser As IParserAccessor = pageHead
            parser.AddParsedSubObject(BuildTitle())
            parser.AddParsedSubObject(New LiteralControl(""))
            Return pageHead
        End Function

        ''' <summary>
        ''' Skins the header panel with the page's theme before it gets its ID; the panel is empty
        ''' here.
        ''' </summary>
        Private Function BuildHeaderPanel() As Panel
            Dim headerPanel As New Panel()
            pnlclhead = headerPanel
            headerPanel.ApplyStyleSheetSkin(Me)
            headerPanel.ID = "pnlclhead"
            Return headerPanel
        End Function

        ''' <summary>
        ''' The script manager sits first in the form, ahead of the Telerik controls that rely on
        ''' it.
        ''' </summary>
        Private Function BuildScriptManager() As RadScriptManager
            Dim scriptManager As New RadScriptManager()
            rsm = scriptManager
            scriptManager.ID = "rsm"
            Return scriptManager
        End Function

        ''' <summary>
        ''' First menu item; it navigates through NavigateUrl rather than posting back through the
        ''' menu's click handler.
        ''' </summary>
        Private Function BuildWorkOrdersItem() As RadMenuItem
            Dim item As New RadMenuItem()
            mnuWO = item
            item.ApplyStyleSheetSkin(Me)
            CType(item, IAttributeAccessor).SetAttribute("", "")
            item.ImageUrl = ""
            item.Value = ""
            item.ToolTip = ""
            item.NavigateUrl = ""
            Return item
        End Function

        ''' <summary>
        ''' The combo box is created inside a template, so TemplateControl is set to this page to
        ''' resolve against it. AutoPostBack posts the form on every selection. MarkFirstMatch
        ''' highlights the first item that matches typed text.
        ''' </summary>
        Private Function BuildYearList() As RadComboBox
            Dim yearList As New RadComboBox()
            yearList.TemplateControl = Me
            yearList.ApplyStyleSheetSkin(Me)
            yearList.ID = "ddlYear"
            yearList.EnableViewState = True
            yearList.Width = New Unit(300.0R, UnitType.Pixel)
            yearList.AutoPostBack = True
            yearList.MarkFirstMatch = True
            Return yearList
        End Function

        ''' <summary>
        ''' Each time the menu item instantiates its template, this builds the content in the
        ''' container: literal, year combo box, literal. The combo box is not stored in a field, so
        ''' code must look it up by its ID, ddlYear, within the item.
        ''' </summary>
        Private Sub BuildClientItemTemplate(ByVal container As Control)
            Dim openingText As New LiteralControl("")
            openingText.TemplateControl = Me
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(openingText)
            parser.AddParsedSubObject(BuildYearList())
            Dim closingText As New LiteralControl("")
            closingText.TemplateControl = Me
            parser.AddParsedSubObject(closingText)
        End Sub

        ''' <summary>
        ''' CompiledTemplateBuilder wraps BuildClientItemTemplate as the item's ITemplate, so the
        ''' year list renders inside this menu item.
        ''' </summary>
        Private Function BuildClientItem() As RadMenuItem
            Dim item As New RadMenuItem()
            mnuClient = item
            item.ApplyStyleSheetSkin(Me)
            item.ItemTemplate = New CompiledTemplateBuilder(AddressOf BuildClientItemTemplate)
            CType(item, IAttributeAccessor).SetAttribute("", "")
            item.Value = ""
            Return item
        End Function

        Private Function BuildNewItem() As RadMenuItem
            Dim item As New RadMenuItem()
            mnuNew = item
            item.ApplyStyleSheetSkin(Me)
            CType(item, IAttributeAccessor).SetAttribute("", "")
            item.ImageUrl = ""
            item.Value = ""
            item.ToolTip = ""
            Return item
        End Function

        ''' <summary>
        ''' Same shape as the new item; what it does when clicked is left to mnu_ItemClick.
        ''' </summary>
        Private Function BuildRefreshItem() As RadMenuItem
            Dim item As New RadMenuItem()
            mnuRefresh = item
            item.ApplyStyleSheetSkin(Me)
            CType(item, IAttributeAccessor).SetAttribute("", "")
            item.ImageUrl = ""
            item.Value = ""
            item.ToolTip = ""
            Return item
        End Function

        ''' <summary>
        ''' Unlike the other items, this one also sets Target, so its NavigateUrl can open in
        ''' another frame or window.
        ''' </summary>
        Private Function BuildHelpItem() As RadMenuItem
            Dim item As New RadMenuItem()
            RadMenuItem6 = item
            item.ApplyStyleSheetSkin(Me)
            CType(item, IAttributeAccessor).SetAttribute("", "")
            item.Value = ""
            item.ImageUrl = ""
            item.ToolTip = ""
            item.NavigateUrl = ""
            item.Target = ""
            Return item
        End Function

        ''' <summary>
        ''' The menu spans the full width of its container. The five items are added in display
        ''' order. ItemClick is routed to the base class's mnu_ItemClick.
        ''' </summary>
        Private Function BuildMenu() As RadMenu
            Dim pageMenu As New RadMenu()
            mnu = pageMenu
            pageMenu.ApplyStyleSheetSkin(Me)
            pageMenu.ID = "mnu"
            pageMenu.Width = New Unit(100.0R, UnitType.Percentage)
            pageMenu.Items.Add(BuildWorkOrdersItem())
            pageMenu.Items.Add(BuildClientItem())
            pageMenu.Items.Add(BuildNewItem())
            pageMenu.Items.Add(BuildRefreshItem())
            pageMenu.Items.Add(BuildHelpItem())
            AddHandler pageMenu.ItemClick, AddressOf mnu_ItemClick
            Return pageMenu
        End Function

        ''' <summary>
        ''' With view state off, anything added to this placeholder is lost on postback, so errors
        ''' have to be added again on each request that shows them.
        ''' </summary>
        Private Function BuildErrorPlaceHolder() As PlaceHolder
            Dim errorHolder As New PlaceHolder()
            phErrors = errorHolder
            errorHolder.ID = "phErrors"
            errorHolder.EnableViewState = False
            Return errorHolder
        End Function

        ''' <summary>
        ''' The div starts hidden, so it and the placeholder inside it render nothing until code
        ''' sets Visible to True.
        ''' </summary>
        Private Function BuildErrorDiv() As HtmlGenericControl
            Dim errorDiv As New HtmlGenericControl("div")
            divError = errorDiv
            errorDiv.ID = "divError"
            CType(errorDiv, IAttributeAccessor).SetAttribute("", "")
            errorDiv.Visible = False
            Dim parser As IParserAccessor = errorDiv
            parser.AddParsedSubObject(New LiteralControl(""))
            parser.AddParsedSubObject(BuildErrorPlaceHolder())
            parser.AddParsedSubObject(New LiteralControl(""))
            Return errorDiv
        End Function

        ''' <summary>
        ''' Shared by the header context menu and the filter menu, so both collapse with the same
        ''' 200 ms OutQuint animation.
        ''' </summary>
        Private Sub ApplyCollapseAnimation(ByVal animation As AnimationSettings)
            animation.Type = AnimationType.OutQuint
            animation.Duration = 200
        End Sub

        ''' <summary>
        ''' One name serves as unique name, data field and header text, so the column is looked up
        ''' by the same string it binds to.
        ''' </summary>
        Private Function BuildBoundColumn(ByVal fieldName As String) As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.UniqueName = fieldName
            column.DataField = fieldName
            column.HeaderText = fieldName
            Return column
        End Function

        ''' <summary>
        ''' Same as BuildPlainLinkColumn, except this one also sets NavigateUrl and the other leaves
        ''' it unset.
        ''' </summary>
        Private Function BuildLinkColumn(ByVal fieldName As String) As GridHyperLinkColumn
            Dim column As New GridHyperLinkColumn()
            column.UniqueName = fieldName
            column.DataTextField = fieldName
            column.NavigateUrl = ""
            column.HeaderText = fieldName
            column.SortExpression = fieldName
            Return column
        End Function

        Private Function BuildPlainLinkColumn(ByVal fieldName As String) As GridHyperLinkColumn
            Dim column As New GridHyperLinkColumn()
            column.UniqueName = fieldName
            column.DataTextField = fieldName
            column.HeaderText = fieldName
            column.SortExpression = fieldName
            Return column
        End Function

        ''' <summary>
        ''' Adds nine columns in display order: a bound column, a link column, six bound columns,
        ''' then a link column with no NavigateUrl.
        ''' </summary>
        Private Sub AddColumns(ByVal columns As GridColumnCollection)
            columns.Add(BuildBoundColumn(""))
            columns.Add(BuildLinkColumn(""))
            columns.Add(BuildBoundColumn(""))
            columns.Add(BuildBoundColumn(""))
            columns.Add(BuildBoundColumn(""))
            columns.Add(BuildBoundColumn(""))
            columns.Add(BuildBoundColumn(""))
            columns.Add(BuildBoundColumn(""))
            columns.Add(BuildPlainLinkColumn(""))
        End Sub

        ''' <summary>
        ''' Hidden, fixed 19 px expand column; the grid defines no detail tables for it to expand.
        ''' </summary>
        Private Function BuildExpandColumn() As GridExpandColumn
            Dim column As New GridExpandColumn()
            column.FilterImageUrl = ""
            column.SortAscImageUrl = ""
            column.SortDescImageUrl = ""
            column.Visible = False
            column.HeaderStyle.Width = New Unit(19.0R, UnitType.Pixel)
            Return column
        End Function

        ''' <summary>
        ''' Hidden row indicator column, fixed at 20 px.
        ''' </summary>
        Private Function BuildRowIndicatorColumn() As GridRowIndicatorColumn
            Dim column As New GridRowIndicatorColumn()
            column.Visible = False
            column.HeaderStyle.Width = New Unit(20.0R, UnitType.Pixel)
            Return column
        End Function

        ''' <summary>
        ''' Settings on MasterTableView apply to the grid's top-level rows: its columns, edit column
        ''' images and the two hidden helper columns.
        ''' </summary>
        Private Sub SetUpTableView(ByVal tableView As GridTableView)
            AddColumns(tableView.Columns)
            Dim editColumn As GridEditCommandColumn = tableView.EditFormSettings.EditColumn
            editColumn.FilterImageUrl = ""
            editColumn.SortAscImageUrl = ""
            editColumn.SortDescImageUrl = ""
            tableView.ExpandCollapseColumn = BuildExpandColumn()
            tableView.RowIndicatorColumn = BuildRowIndicatorColumn()
        End Sub

        ''' <summary>
        ''' Columns can be resized and fitted to content, with text clipped rather than the grid
        ''' growing. Rows cannot be resized. The new width applies only when the drag ends, not
        ''' live.
        ''' </summary>
        Private Sub SetUpResizing(ByVal resizing As GridResizing)
            resizing.AllowColumnResize = True
            resizing.AllowRowResize = False
            resizing.ResizeGridOnColumnResize = False
            resizing.ClipCellContentOnResize = True
            resizing.EnableRealTimeResize = False
            resizing.AllowResizeToFit = True
        End Sub

        ''' <summary>
        ''' With AutoGenerateColumns off, only the nine columns from AddColumns appear, 50 rows per
        ''' page. NeedDataSource lets the grid ask Grid_NeedDataSource for data whenever it pages,
        ''' sorts or filters. Rows pass through Grid_ItemDataBound as they bind. Grid_Init is
        ''' attached before the grid joins the tree, so it runs during the grid's Init.
        ''' </summary>
        Private Function BuildGrid() As RadGrid
            Dim requestsGrid As New RadGrid()
            Grid = requestsGrid
            requestsGrid.ApplyStyleSheetSkin(Me)
            requestsGrid.ID = "Grid"
            requestsGrid.AutoGenerateColumns = False
            requestsGrid.AllowPaging = True
            CType(requestsGrid, IAttributeAccessor).SetAttribute("", "")
            requestsGrid.PageSize = 50
            requestsGrid.AllowFilteringByColumn = True
            requestsGrid.AllowSorting = True
            requestsGrid.GridLines = GridLines.None
            ApplyCollapseAnimation(requestsGrid.HeaderContextMenu.CollapseAnimation)
            SetUpTableView(requestsGrid.MasterTableView)
            SetUpResizing(requestsGrid.ClientSettings.Resizing)
            ApplyCollapseAnimation(requestsGrid.FilterMenu.CollapseAnimation)
            AddHandler requestsGrid.NeedDataSource, AddressOf Grid_NeedDataSource
            AddHandler requestsGrid.ItemDataBound, AddressOf Grid_ItemDataBound
            AddHandler requestsGrid.Init, AddressOf Grid_Init
            Return requestsGrid
        End Function

        ''' <summary>
        ''' The form holds every interactive control, so postbacks from the menu, year list and grid
        ''' go through it.
        ''' </summary>
        Private Function BuildForm() As HtmlForm
            Dim pageForm As New HtmlForm()
            form1 = pageForm
            pageForm.ID = "form1"
            Dim parser As IParserAccessor = pageForm
            parser.AddParsedSubObject(New LiteralControl(""))
            parser.AddParsedSubObject(BuildScriptManager())
            parser.AddParsedSubObject(New LiteralControl(""))
            parser.AddParsedSubObject(BuildMenu())
            parser.AddParsedSubObject(New LiteralControl(""))
            parser.AddParsedSubObject(BuildErrorDiv())
            parser.AddParsedSubObject(New LiteralControl(""))
            parser.AddParsedSubObject(BuildGrid())
            parser.AddParsedSubObject(New LiteralControl(""))
            Return pageForm
        End Function

        ''' <summary>
        ''' Footer panel, skinned like the header and likewise empty.
        ''' </summary>
        Private Function BuildFooterPanel() As Panel
            Dim footerPanel As New Panel()
            pnlclfoot = footerPanel
            footerPanel.ApplyStyleSheetSkin(Me)
            footerPanel.ID = "pnlclfoot"
            Return footerPanel
        End Function

        ''' <summary>
        ''' Turns off event validation and calls InitializeCulture before creating any child
        ''' control. Children are then added to the page in render order: head, header panel, form,
        ''' footer panel.
        ''' </summary>
        Private Sub BuildPageTree(ByVal target As clientclientservicerequests_aspx)
            target.EnableEventValidation = False
            InitializeCulture()
            Dim parser As IParserAccessor = target
            parser.AddParsedSubObject(New LiteralControl(""))
            parser.AddParsedSubObject(New LiteralControl(""))
            parser.AddParsedSubObject(BuildHead())
            parser.AddParsedSubObject(New LiteralControl(""))
            parser.AddParsedSubObject(BuildHeaderPanel())
            parser.AddParsedSubObject(New LiteralControl(""))
            parser.AddParsedSubObject(BuildForm())
            parser.AddParsedSubObject(New LiteralControl(""))
            parser.AddParsedSubObject(BuildFooterPanel())
            parser.AddParsedSubObject(New LiteralControl(""))
        End Sub

        ''' <summary>
        ''' Runs the base initialization first, then builds the tree, so every control field is set
        ''' before later page events run.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildPageTree(Me)
        End Sub

        ''' <summary>
        ''' Returns a fixed integer that the framework reads as this page type's control-hierarchy
        ''' hash.
        ''' </summary>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -197254609
        End Function

        ''' <summary>
        ''' Forwards straight to the base page, which runs the usual page lifecycle.
        ''' </summary>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
