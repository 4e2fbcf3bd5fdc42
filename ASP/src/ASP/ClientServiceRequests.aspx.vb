Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP

    ''' <summary>
    ''' Page class for ~/ClientServiceRequests.aspx. It inherits ClientServiceRequests, which
    ''' supplies the control fields and event handlers, and it builds the page's whole control tree
    ''' in a fixed order on every request.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class clientservicerequests_aspx
        Inherits ClientServiceRequests
        Implements System.Web.IHttpHandler

        ''' <summary>
        ''' Shared, so the dependency list is built by the first instance and reused by every later
        ''' request in the same application domain.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/ClientServiceRequests.aspx"
            ' Only the first instance fills __fileDependencies. Later instances skip this block
            ' and reuse the stored list.
            If Not __initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/ClientServiceRequests.aspx"
                dependencies(1) = ""
                ' Kept in wrapped form so FrameworkInitialize can pass the same object to
                ' AddWrappedFileDependencies on each request.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' Set in the constructor, so it applies to every request this page handles.
            ' ScriptTimeout is measured in seconds.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildLiteral1() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral2() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitleText() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlTitle
            Dim title As New HtmlTitle()
            Dim titleText As LiteralControl = Me.BuildTitleText()
            Dim parser As IParserAccessor = CType(title, IParserAccessor)
            parser.AddParsedSubObject(titleText)
            Return title
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHead1() As HtmlHead
            Dim head As New HtmlHead("head")
            Me.Head1 = head
            head.ID = "Head1"
            Dim title As HtmlTitle = Me.BuildTitle()
            Dim parser As IParserAccessor = CType(head, IParserAccessor)
            parser.AddParsedSubObject(title)
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral4() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral5() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRsm() As RadScriptManager
            Dim scriptManager As New RadScriptManager()
            Me.rsm = scriptManager
            scriptManager.ID = "rsm"
            Return scriptManager
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral6() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMnuWO() As RadMenuItem
            Dim item As New RadMenuItem()
            Me.mnuWO = item
            item.ApplyStyleSheetSkin(Me)
            CType(item, IAttributeAccessor).SetAttribute("", "")
            item.ImageUrl = ""
            item.Value = ""
            item.ToolTip = ""
            item.NavigateUrl = ""
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral7() As LiteralControl
            Dim literal As New LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        ''' <summary>
        ''' ddViews is never assigned to a page field. Code reaching it must look it up inside the
        ''' menu item's template container.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildDdViews() As DropDownList
            Dim dropDown As New DropDownList()
            dropDown.TemplateControl = Me
            dropDown.ApplyStyleSheetSkin(Me)
            dropDown.ID = "ddViews"
            ' Every selection change posts the page back. That postback comes from the drop-down
            ' itself, not from the menu's ItemClick.
            dropDown.AutoPostBack = True
            ' The list items are kept in view state, so they survive postbacks without being
            ' refilled each time.
            dropDown.EnableViewState = True
            dropDown.Width = New Unit(300.0R, UnitType.Pixel)
            Return dropDown
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral8() As LiteralControl
            Dim literal As New LiteralControl("")
            literal.TemplateControl = Me
            Return literal
        End Function

        ''' <summary>
        ''' Runs each time the client menu item's template is instantiated. It adds the literal, the
        ''' drop-down and the literal in that order.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildMnuClientTemplate(ByVal container As Control)
            Dim literalBefore As LiteralControl = Me.BuildLiteral7()
            Dim parser As IParserAccessor = CType(container, IParserAccessor)
            parser.AddParsedSubObject(literalBefore)
            Dim dropDown As DropDownList = Me.BuildDdViews()
            parser.AddParsedSubObject(dropDown)
            Dim literalAfter As LiteralControl = Me.BuildLiteral8()
            parser.AddParsedSubObject(literalAfter)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildMnuClient() As RadMenuItem
            Dim item As New RadMenuItem()
            Me.mnuClient = item
            item.ApplyStyleSheetSkin(Me)
            ' The template replaces the item's normal text and image rendering with the view
            ' drop-down.
            item.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.BuildMnuClientTemplate))
            CType(item, IAttributeAccessor).SetAttribute("", "")
            item.Value = ""
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMnuNew() As RadMenuItem
            Dim item As New RadMenuItem()
            Me.mnuNew = item
            item.ApplyStyleSheetSkin(Me)
            CType(item, IAttributeAccessor).SetAttribute("", "")
            item.ImageUrl = ""
            item.Value = ""
            item.ToolTip = ""
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMnuRefresh() As RadMenuItem
            Dim item As New RadMenuItem()
            Me.mnuRefresh = item
            item.ApplyStyleSheetSkin(Me)
            CType(item, IAttributeAccessor).SetAttribute("", "")
            item.ImageUrl = ""
            item.Value = ""
            item.ToolTip = ""
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRadMenuItem6() As RadMenuItem
            Dim item As New RadMenuItem()
            Me.RadMenuItem6 = item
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
        ''' The order of adding here sets the display order: work orders, view selector, new,
        ''' refresh, then the link item. Reordering also shifts each item's index in mnu.Items.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildMnuItems(ByVal items As RadMenuItemCollection)
            Dim workOrderItem As RadMenuItem = Me.BuildMnuWO()
            items.Add(workOrderItem)
            Dim clientItem As RadMenuItem = Me.BuildMnuClient()
            items.Add(clientItem)
            Dim newItem As RadMenuItem = Me.BuildMnuNew()
            items.Add(newItem)
            Dim refreshItem As RadMenuItem = Me.BuildMnuRefresh()
            items.Add(refreshItem)
            Dim linkItem As RadMenuItem = Me.BuildRadMenuItem6()
            items.Add(linkItem)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildMnu() As RadMenu
            Dim menu As New RadMenu()
            Me.mnu = menu
            menu.ApplyStyleSheetSkin(Me)
            menu.ID = "mnu"
            menu.Width = New Unit(100.0R, UnitType.Percentage)
            Me.BuildMnuItems(menu.Items)
            ' Clicks on menu items are routed to mnu_ItemClick in the base class.
            AddHandler menu.ItemClick, AddressOf Me.mnu_ItemClick
            Return menu
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral9() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral10() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildPhErrors() As PlaceHolder
            Dim placeHolder As New PlaceHolder()
            Me.phErrors = placeHolder
            placeHolder.ID = "phErrors"
            ' View state is off, so anything added here is not restored on postback. Messages show
            ' only on the request that added them.
            placeHolder.EnableViewState = False
            Return placeHolder
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral11() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDivError() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            Me.divError = div
            div.ID = "divError"
            CType(div, IAttributeAccessor).SetAttribute("", "")
            ' Starts hidden, so it and its error placeholder render nothing until Visible is set
            ' to True.
            div.Visible = False
            Dim literalBefore As LiteralControl = Me.BuildLiteral10()
            Dim parser As IParserAccessor = CType(div, IParserAccessor)
            parser.AddParsedSubObject(literalBefore)
            Dim placeHolder As PlaceHolder = Me.BuildPhErrors()
            parser.AddParsedSubObject(placeHolder)
            Dim literalAfter As LiteralControl = Me.BuildLiteral11()
            parser.AddParsedSubObject(literalAfter)
            Return div
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral12() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn1() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.UniqueName = ""
            column.DataField = ""
            column.HeaderText = ""
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn2() As GridHyperLinkColumn
            Dim column As New GridHyperLinkColumn()
            column.UniqueName = ""
            column.DataTextField = ""
            column.NavigateUrl = ""
            column.HeaderText = ""
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn3() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.UniqueName = ""
            column.DataField = ""
            column.HeaderText = ""
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn4() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.UniqueName = ""
            column.DataField = ""
            column.HeaderText = ""
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn5() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.UniqueName = ""
            column.DataField = ""
            column.HeaderText = ""
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn6() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.UniqueName = ""
            column.DataField = ""
            column.HeaderText = ""
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn7() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.UniqueName = ""
            column.DataField = ""
            column.HeaderText = ""
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn8() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.UniqueName = ""
            column.DataField = ""
            column.HeaderText = ""
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn9() As GridHyperLinkColumn
            Dim column As New GridHyperLinkColumn()
            column.UniqueName = ""
            column.DataTextField = ""
            column.HeaderText = ""
            Return column
        End Function

        ''' <summary>
        ''' The grid shows these nine columns left to right in this order, because automatic column
        ''' generation is turned off.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildGridColumns(ByVal columns As GridColumnCollection)
            Dim column1 As GridBoundColumn = Me.BuildColumn1()
            columns.Add(column1)
            Dim column2 As GridHyperLinkColumn = Me.BuildColumn2()
            columns.Add(column2)
            Dim column3 As GridBoundColumn = Me.BuildColumn3()
            columns.Add(column3)
            Dim column4 As GridBoundColumn = Me.BuildColumn4()
            columns.Add(column4)
            Dim column5 As GridBoundColumn = Me.BuildColumn5()
            columns.Add(column5)
            Dim column6 As GridBoundColumn = Me.BuildColumn6()
            columns.Add(column6)
            Dim column7 As GridBoundColumn = Me.BuildColumn7()
            columns.Add(column7)
            Dim column8 As GridBoundColumn = Me.BuildColumn8()
            columns.Add(column8)
            Dim column9 As GridHyperLinkColumn = Me.BuildColumn9()
            columns.Add(column9)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildEditColumn(ByVal editColumn As GridEditCommandColumn)
            editColumn.FilterImageUrl = ""
            editColumn.SortAscImageUrl = ""
            editColumn.SortDescImageUrl = ""
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildEditFormSettings(ByVal settings As GridEditFormSettings)
            Me.BuildEditColumn(settings.EditColumn)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildExpandColumnHeaderStyle(ByVal style As TableItemStyle)
            style.Width = New Unit(19.0R, UnitType.Pixel)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildExpandColumn() As GridExpandColumn
            Dim column As New GridExpandColumn()
            column.FilterImageUrl = ""
            column.SortAscImageUrl = ""
            column.SortDescImageUrl = ""
            ' The expand column is hidden. Its 19 px header width matters only if it is made
            ' visible.
            column.Visible = False
            Me.BuildExpandColumnHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildRowIndicatorHeaderStyle(ByVal style As TableItemStyle)
            style.Width = New Unit(20.0R, UnitType.Pixel)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildRowIndicatorColumn() As GridRowIndicatorColumn
            Dim column As New GridRowIndicatorColumn()
            ' The row indicator column is hidden. Its 20 px header width matters only if it is
            ' made visible.
            column.Visible = False
            Me.BuildRowIndicatorHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildMasterTableView(ByVal tableView As GridTableView)
            Me.BuildGridColumns(tableView.Columns)
            Me.BuildEditFormSettings(tableView.EditFormSettings)
            Dim expandColumn As GridExpandColumn = Me.BuildExpandColumn()
            tableView.ExpandCollapseColumn = expandColumn
            Dim rowIndicatorColumn As GridRowIndicatorColumn = Me.BuildRowIndicatorColumn()
            tableView.RowIndicatorColumn = rowIndicatorColumn
        End Sub

        ''' <summary>
        ''' The body scrolls inside a 600 px area while the header row stays fixed. With 50 rows per
        ''' page, rows past that height scroll instead of growing the page.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildScrolling(ByVal scrolling As GridScrolling)
            scrolling.AllowScroll = True
            scrolling.ScrollHeight = New Unit(600.0R, UnitType.Pixel)
            scrolling.UseStaticHeaders = True
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildClientSettings(ByVal settings As GridClientSettings)
            Me.BuildScrolling(settings.Scrolling)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildGrid() As RadGrid
            Dim radGrid As New RadGrid()
            ' Me.Grid is assigned before configuration, so the base class handlers can refer to
            ' the grid.
            Me.Grid = radGrid
            radGrid.ApplyStyleSheetSkin(Me)
            radGrid.ID = "Grid"
            radGrid.AutoGenerateColumns = False
            radGrid.HorizontalAlign = HorizontalAlign.NotSet
            radGrid.AllowPaging = True
            CType(radGrid, IAttributeAccessor).SetAttribute("", "")
            ' Rows are split into pages of 50. For example, 120 requests give three pages of 50,
            ' 50 and 20 rows.
            radGrid.PageSize = 50
            Me.BuildMasterTableView(radGrid.MasterTableView)
            Me.BuildClientSettings(radGrid.ClientSettings)
            ' The grid raises NeedDataSource whenever it must rebind, such as on a page change, so
            ' the data is fetched there rather than bound once.
            AddHandler radGrid.NeedDataSource, AddressOf Me.Grid_NeedDataSource
            ' Raised once for each grid item as it is bound, including header and footer items.
            AddHandler radGrid.ItemDataBound, AddressOf Me.Grid_ItemDataBound
            Return radGrid
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral13() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        ''' <summary>
        ''' Inside the form, the script manager comes before the menu and the grid. Telerik AJAX
        ''' controls need a script manager on the page to register their scripts.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildForm1() As HtmlForm
            Dim form As New HtmlForm()
            Me.form1 = form
            form.ID = "form1"
            Dim literal5 As LiteralControl = Me.BuildLiteral5()
            Dim parser As IParserAccessor = CType(form, IParserAccessor)
            parser.AddParsedSubObject(literal5)
            Dim scriptManager As RadScriptManager = Me.BuildRsm()
            parser.AddParsedSubObject(scriptManager)
            Dim literal6 As LiteralControl = Me.BuildLiteral6()
            parser.AddParsedSubObject(literal6)
            Dim menu As RadMenu = Me.BuildMnu()
            parser.AddParsedSubObject(menu)
            Dim literal9 As LiteralControl = Me.BuildLiteral9()
            parser.AddParsedSubObject(literal9)
            Dim errorDiv As HtmlGenericControl = Me.BuildDivError()
            parser.AddParsedSubObject(errorDiv)
            Dim literal12 As LiteralControl = Me.BuildLiteral12()
            parser.AddParsedSubObject(literal12)
            Dim radGrid As RadGrid = Me.BuildGrid()
            parser.AddParsedSubObject(radGrid)
            Dim literal13 As LiteralControl = Me.BuildLiteral13()
            parser.AddParsedSubObject(literal13)
            Return form
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral14() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal page As clientservicerequests_aspx)
            page.EnableEventValidation = False
            ' Culture is set up before any control is created, so culture-dependent formatting
            ' applies to the whole tree.
            Me.InitializeCulture()
            Dim literal1 As LiteralControl = Me.BuildLiteral1()
            Dim parser As IParserAccessor = CType(page, IParserAccessor)
            parser.AddParsedSubObject(literal1)
            Dim literal2 As LiteralControl = Me.BuildLiteral2()
            parser.AddParsedSubObject(literal2)
            Dim head As HtmlHead = Me.BuildHead1()
            parser.AddParsedSubObject(head)
            Dim literal4 As LiteralControl = Me.BuildLiteral4()
            parser.AddParsedSubObject(literal4)
            Dim form As HtmlForm = Me.BuildForm1()
            parser.AddParsedSubObject(form)
            Dim literal14 As LiteralControl = Me.BuildLiteral14()
            parser.AddParsedSubObject(literal14)
        End Sub

        ''' <summary>
        ''' The base initialisation runs first, then the tree is built, then the file dependencies
        ''' are attached to this request.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1119292581
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
