Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
''' <summary>
''' Page class that builds the control tree for the ClientWorkorders base class. Event handlers and
''' the fields it assigns live in that base.
''' </summary>
Public Class clientworkorders_aspx
    Inherits ClientWorkorders

    Public Sub New()
        Me.AppRelativeVirtualPath = "~/clientworkorders.aspx"
        ' ScriptTimeout is in seconds, so 30,000,000 allows about 347 days (30,000,000 / 86,400)
        ' before a request is cut off.
        Server.ScriptTimeout = 30000000
    End Sub

    Private Function BuildLiteral1() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    Private Function BuildLiteral2() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    Private Function BuildLiteral3() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    Private Function BuildTitle() As HtmlTitle
        Dim ctrl As New HtmlTitle()
        Dim lit As LiteralControl = BuildLiteral3()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(lit)
        Return ctrl
    End Function

    Private Function BuildLiteral4() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    Private Function BuildHead1() As HtmlHead
        Dim ctrl As New HtmlHead("")
        Head1 = ctrl
        ctrl.ID = "Head1"
        Dim title As HtmlTitle = BuildTitle()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(title)
        Dim lit As LiteralControl = BuildLiteral4()
        parser.AddParsedSubObject(lit)
        Return ctrl
    End Function

    Private Function BuildLiteral5() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    Private Function BuildLiteral6() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    Private Function BuildPnlClHead() As Panel
        Dim ctrl As New Panel()
        pnlclhead = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "pnlclhead"
        Dim lit As LiteralControl = BuildLiteral6()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(lit)
        Return ctrl
    End Function

    Private Function BuildLiteral7() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    Private Function BuildLiteral8() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    Private Function BuildRsm() As RadScriptManager
        Dim ctrl As New RadScriptManager()
        rsm = ctrl
        ctrl.ID = "rsm"
        Return ctrl
    End Function

    Private Function BuildLiteral9() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    Private Function BuildMnuWO() As RadMenuItem
        Dim item As New RadMenuItem()
        mnuWO = item
        item.ApplyStyleSheetSkin(Me)
        DirectCast(item, IAttributeAccessor).SetAttribute("", "")
        item.ImageUrl = ""
        item.Value = ""
        item.ToolTip = ""
        item.NavigateUrl = ""
        Return item
    End Function

    Private Function BuildLiteral10() As LiteralControl
        Dim lit As New LiteralControl("")
        lit.TemplateControl = Me
        Return lit
    End Function

    Private Function BuildDdlClients() As DropDownList
        Dim ctrl As New DropDownList()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "ddlClients"
        ' Changing the client posts back at once, so the list can be reloaded for the new client.
        ctrl.AutoPostBack = True
        ' View state keeps the dropdown items across postbacks, so the selection survives without
        ' refilling the list each time.
        ctrl.EnableViewState = True
        Return ctrl
    End Function

    Private Function BuildLiteral11() As LiteralControl
        Dim lit As New LiteralControl("")
        lit.TemplateControl = Me
        Return lit
    End Function

    ''' <summary>
    ''' Template content for the client item: literal, dropdown, literal. It runs each time the
    ''' template is instantiated.
    ''' </summary>
    Private Sub BuildMnuClientTemplate(container As Control)
        Dim lit1 As LiteralControl = BuildLiteral10()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(lit1)
        Dim ddl As DropDownList = BuildDdlClients()
        parser.AddParsedSubObject(ddl)
        Dim lit2 As LiteralControl = BuildLiteral11()
        parser.AddParsedSubObject(lit2)
    End Sub

    ''' <summary>
    ''' The client picker is a templated menu item. Its dropdown is created inside the template, so
    ''' no page field points to it and code must look it up under this item.
    ''' </summary>
    Private Function BuildMnuClient() As RadMenuItem
        Dim item As New RadMenuItem()
        mnuClient = item
        item.ApplyStyleSheetSkin(Me)
        item.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildMnuClientTemplate))
        DirectCast(item, IAttributeAccessor).SetAttribute("", "")
        item.Value = ""
        Return item
    End Function

    Private Function BuildLiteral12() As LiteralControl
        Dim lit As New LiteralControl("")
        lit.TemplateControl = Me
        Return lit
    End Function

    ''' <summary>
    ''' AutoPostBack is not set, so ticking the box posts nothing by itself. Its state is sent with
    ''' the next postback, such as a refresh or client change.
    ''' </summary>
    Private Function BuildChkShowClosedClientWO() As CheckBox
        Dim ctrl As New CheckBox()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "chkShowClosedClientWO"
        ctrl.Text = ""
        Return ctrl
    End Function

    Private Function BuildLiteral13() As LiteralControl
        Dim lit As New LiteralControl("")
        lit.TemplateControl = Me
        Return lit
    End Function

    Private Sub BuildMnuShowClosedTemplate(container As Control)
        Dim lit1 As LiteralControl = BuildLiteral12()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(lit1)
        Dim chk As CheckBox = BuildChkShowClosedClientWO()
        parser.AddParsedSubObject(chk)
        Dim lit2 As LiteralControl = BuildLiteral13()
        parser.AddParsedSubObject(lit2)
    End Sub

    ''' <summary>
    ''' Templated menu item holding the show-closed check box. Like the dropdown, the check box has
    ''' no page field and is reached through this item.
    ''' </summary>
    Private Function BuildMnuShowClosed() As RadMenuItem
        Dim item As New RadMenuItem()
        mnuShowClosed = item
        item.ApplyStyleSheetSkin(Me)
        item.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildMnuShowClosedTemplate))
        DirectCast(item, IAttributeAccessor).SetAttribute("", "")
        item.Value = ""
        Return item
    End Function

    Private Function BuildMnuRefresh() As RadMenuItem
        Dim item As New RadMenuItem()
        mnuRefresh = item
        item.ApplyStyleSheetSkin(Me)
        DirectCast(item, IAttributeAccessor).SetAttribute("", "")
        item.ImageUrl = ""
        item.Value = ""
        item.ToolTip = ""
        Return item
    End Function

    Private Function BuildRadMenuItem6() As RadMenuItem
        Dim item As New RadMenuItem()
        RadMenuItem6 = item
        item.ApplyStyleSheetSkin(Me)
        DirectCast(item, IAttributeAccessor).SetAttribute("", "")
        item.Value = ""
        item.ImageUrl = ""
        item.ToolTip = ""
        item.NavigateUrl = ""
        item.Target = ""
        Return item
    End Function

    ''' <summary>
    ''' Items are added in display order: work orders, client picker, closed-orders toggle, refresh,
    ''' then the extra link item.
    ''' </summary>
    Private Sub BuildMnuItems(items As RadMenuItemCollection)
        Dim item1 As RadMenuItem = BuildMnuWO()
        items.Add(item1)
        Dim item2 As RadMenuItem = BuildMnuClient()
        items.Add(item2)
        Dim item3 As RadMenuItem = BuildMnuShowClosed()
        items.Add(item3)
        Dim item4 As RadMenuItem = BuildMnuRefresh()
        items.Add(item4)
        Dim item5 As RadMenuItem = BuildRadMenuItem6()
        items.Add(item5)
    End Sub

    ''' <summary>
    ''' Clicks on menu items go to mnu_ItemClick.
    ''' </summary>
    Private Function BuildMnu() As RadMenu
        Dim ctrl As New RadMenu()
        mnu = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "mnu"
        BuildMnuItems(ctrl.Items)
        AddHandler ctrl.ItemClick, AddressOf mnu_ItemClick
        Return ctrl
    End Function

    Private Function BuildLiteral14() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    Private Function BuildLiteral15() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    ''' <summary>
    ''' View state is off, so messages added in one request are not carried to the next. Each
    ''' postback starts with an empty error list.
    ''' </summary>
    Private Function BuildPhErrors() As PlaceHolder
        Dim ctrl As New PlaceHolder()
        phErrors = ctrl
        ctrl.ID = "phErrors"
        ctrl.EnableViewState = False
        Return ctrl
    End Function

    Private Function BuildLiteral16() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    ''' <summary>
    ''' Error container, hidden until code makes it visible. While hidden, nothing inside it is
    ''' rendered.
    ''' </summary>
    Private Function BuildDivError() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("")
        divError = ctrl
        ctrl.ID = "divError"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("", "")
        ctrl.Visible = False
        Dim lit1 As LiteralControl = BuildLiteral15()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(lit1)
        Dim ph As PlaceHolder = BuildPhErrors()
        parser.AddParsedSubObject(ph)
        Dim lit2 As LiteralControl = BuildLiteral16()
        parser.AddParsedSubObject(lit2)
        Return ctrl
    End Function

    Private Function BuildLiteral17() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    ''' <summary>
    ''' Both grid popup menus close with the same 200 ms OutQuint animation. Change them together to
    ''' keep them matching.
    ''' </summary>
    Private Sub BuildHeaderContextMenuCollapseAnimation(animation As AnimationSettings)
        animation.Type = AnimationType.OutQuint
        animation.Duration = 200
    End Sub

    Private Sub BuildGridHeaderContextMenu(menu As GridHeaderContextMenu)
        BuildHeaderContextMenuCollapseAnimation(menu.CollapseAnimation)
    End Sub

    Private Function BuildColumn1() As GridHyperLinkColumn
        Dim col As New GridHyperLinkColumn()
        col.UniqueName = ""
        col.DataTextField = ""
        col.HeaderText = ""
        col.SortExpression = ""
        Return col
    End Function

    Private Function BuildColumn2() As GridBoundColumn
        Dim col As New GridBoundColumn()
        col.UniqueName = ""
        col.DataField = ""
        col.HeaderText = ""
        Return col
    End Function

    Private Function BuildColumn3() As GridBoundColumn
        Dim col As New GridBoundColumn()
        col.UniqueName = ""
        col.DataField = ""
        col.HeaderText = ""
        Return col
    End Function

    Private Function BuildColumn4() As GridBoundColumn
        Dim col As New GridBoundColumn()
        col.UniqueName = ""
        col.DataField = ""
        col.HeaderText = ""
        Return col
    End Function

    Private Function BuildColumn5() As GridBoundColumn
        Dim col As New GridBoundColumn()
        col.UniqueName = ""
        col.DataField = ""
        col.HeaderText = ""
        Return col
    End Function

    Private Function BuildColumn6() As GridBoundColumn
        Dim col As New GridBoundColumn()
        col.UniqueName = ""
        col.DataField = ""
        col.HeaderText = ""
        Return col
    End Function

    Private Function BuildColumn7() As GridBoundColumn
        Dim col As New GridBoundColumn()
        col.UniqueName = ""
        col.DataField = ""
        col.HeaderText = ""
        Return col
    End Function

    ''' <summary>
    ''' Shows a Boolean field as a check box rather than as text.
    ''' </summary>
    Private Function BuildColumn8() As GridCheckBoxColumn
        Dim col As New GridCheckBoxColumn()
        col.UniqueName = ""
        col.DataField = ""
        col.HeaderText = ""
        Return col
    End Function

    Private Function BuildColumn9() As GridBoundColumn
        Dim col As New GridBoundColumn()
        col.UniqueName = ""
        col.DataField = ""
        col.HeaderText = ""
        Return col
    End Function

    ''' <summary>
    ''' This link column sets no bound text field here. Its content comes from whatever fills it at
    ''' bind time.
    ''' </summary>
    Private Function BuildColumn10() As GridHyperLinkColumn
        Dim col As New GridHyperLinkColumn()
        col.UniqueName = ""
        col.HeaderText = ""
        Return col
    End Function

    ''' <summary>
    ''' Columns are added in display order. Column1 is the only one given a SortExpression.
    ''' </summary>
    Private Sub BuildGridColumns(columns As GridColumnCollection)
        Dim col1 As GridHyperLinkColumn = BuildColumn1()
        columns.Add(col1)
        Dim col2 As GridBoundColumn = BuildColumn2()
        columns.Add(col2)
        Dim col3 As GridBoundColumn = BuildColumn3()
        columns.Add(col3)
        Dim col4 As GridBoundColumn = BuildColumn4()
        columns.Add(col4)
        Dim col5 As GridBoundColumn = BuildColumn5()
        columns.Add(col5)
        Dim col6 As GridBoundColumn = BuildColumn6()
        columns.Add(col6)
        Dim col7 As GridBoundColumn = BuildColumn7()
        columns.Add(col7)
        Dim col8 As GridCheckBoxColumn = BuildColumn8()
        columns.Add(col8)
        Dim col9 As GridBoundColumn = BuildColumn9()
        columns.Add(col9)
        Dim col10 As GridHyperLinkColumn = BuildColumn10()
        columns.Add(col10)
    End Sub

    Private Sub BuildGridMasterTableView(view As GridTableView)
        BuildGridColumns(view.Columns)
    End Sub

    ''' <summary>
    ''' Columns can be resized and rows cannot. The grid keeps its width and clips cell text, and
    ''' the new width applies when the drag ends rather than live.
    ''' </summary>
    Private Sub BuildGridResizing(resizing As GridResizing)
        resizing.AllowColumnResize = True
        resizing.AllowRowResize = False
        resizing.ResizeGridOnColumnResize = False
        resizing.ClipCellContentOnResize = True
        resizing.EnableRealTimeResize = False
        resizing.AllowResizeToFit = True
    End Sub

    Private Sub BuildGridClientSettings(settings As GridClientSettings)
        BuildGridResizing(settings.Resizing)
    End Sub

    Private Sub BuildFilterMenuCollapseAnimation(animation As AnimationSettings)
        animation.Type = AnimationType.OutQuint
        animation.Duration = 200
    End Sub

    Private Sub BuildGridFilterMenu(menu As GridFilterMenu)
        BuildFilterMenuCollapseAnimation(menu.CollapseAnimation)
    End Sub

    ''' <summary>
    ''' Grid of work orders. Paging, sorting and filtering are all on, so every page change, sort
    ''' and filter causes a rebind through NeedDataSource.
    ''' </summary>
    Private Function BuildGrid() As RadGrid
        Dim ctrl As New RadGrid()
        Grid = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Grid"
        ' Only the ten declared columns show. A new data field appears only after a matching
        ' column is added.
        ctrl.AutoGenerateColumns = False
        ctrl.AllowPaging = True
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("", "")
        ' Fifty rows per page. For example, 120 orders give three pages of 50, 50 and 20.
        ctrl.PageSize = 50
        ctrl.AllowFilteringByColumn = True
        ctrl.GridLines = GridLines.None
        ctrl.AllowSorting = True
        BuildGridHeaderContextMenu(ctrl.HeaderContextMenu)
        BuildGridMasterTableView(ctrl.MasterTableView)
        BuildGridClientSettings(ctrl.ClientSettings)
        BuildGridFilterMenu(ctrl.FilterMenu)
        ' The handler runs whenever the grid needs data, including after paging, sorting and
        ' filtering. It supplies the whole list, and the grid applies page, sort and filter
        ' itself.
        AddHandler ctrl.NeedDataSource, AddressOf Grid_NeedDataSource
        AddHandler ctrl.ItemDataBound, AddressOf Grid_ItemDataBound
        AddHandler ctrl.Init, AddressOf Grid_Init
        Return ctrl
    End Function

    Private Function BuildLiteral18() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    ''' <summary>
    ''' Inside the form the order is script manager, menu, error div, grid. The Telerik menu and
    ''' grid need the script manager in the same form.
    ''' </summary>
    Private Function BuildForm1() As HtmlForm
        Dim ctrl As New HtmlForm()
        form1 = ctrl
        ctrl.ID = "form1"
        Dim lit1 As LiteralControl = BuildLiteral8()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(lit1)
        ' Added ahead of the menu and grid so it is in place before they register their scripts.
        Dim scriptManager As RadScriptManager = BuildRsm()
        parser.AddParsedSubObject(scriptManager)
        Dim lit2 As LiteralControl = BuildLiteral9()
        parser.AddParsedSubObject(lit2)
        Dim menu As RadMenu = BuildMnu()
        parser.AddParsedSubObject(menu)
        Dim lit3 As LiteralControl = BuildLiteral14()
        parser.AddParsedSubObject(lit3)
        Dim errorDiv As HtmlGenericControl = BuildDivError()
        parser.AddParsedSubObject(errorDiv)
        Dim lit4 As LiteralControl = BuildLiteral17()
        parser.AddParsedSubObject(lit4)
        Dim woGrid As RadGrid = BuildGrid()
        parser.AddParsedSubObject(woGrid)
        Dim lit5 As LiteralControl = BuildLiteral18()
        parser.AddParsedSubObject(lit5)
        Return ctrl
    End Function

    Private Function BuildLiteral19() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    Private Function BuildLiteral20() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    Private Function BuildPnlClFoot() As Panel
        Dim ctrl As New Panel()
        pnlclfoot = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "pnlclfoot"
        Dim lit As LiteralControl = BuildLiteral20()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(lit)
        Return ctrl
    End Function

    Private Function BuildLiteral21() As LiteralControl
        Dim lit As New LiteralControl("")
        Return lit
    End Function

    ''' <summary>
    ''' Builds the page top to bottom: head, header panel, form, footer panel. Only the form holds
    ''' postback controls.
    ''' </summary>
    Private Sub BuildTree(page As clientworkorders_aspx)
        ' Posted values are not checked against what was rendered. A client value not in the
        ' rendered dropdown list reaches the handlers instead of throwing.
        page.EnableEventValidation = False
        ' Culture is set before any child control is created, so controls built below format with
        ' the request culture.
        InitializeCulture()
        Dim lit1 As LiteralControl = BuildLiteral1()
        ' Children are added in render order. Moving a block here moves it in the page output.
        Dim parser As IParserAccessor = page
        parser.AddParsedSubObject(lit1)
        Dim lit2 As LiteralControl = BuildLiteral2()
        parser.AddParsedSubObject(lit2)
        Dim head As HtmlHead = BuildHead1()
        parser.AddParsedSubObject(head)
        Dim lit3 As LiteralControl = BuildLiteral5()
        parser.AddParsedSubObject(lit3)
        Dim headPanel As Panel = BuildPnlClHead()
        parser.AddParsedSubObject(headPanel)
        Dim lit4 As LiteralControl = BuildLiteral7()
        parser.AddParsedSubObject(lit4)
        Dim form As HtmlForm = BuildForm1()
        parser.AddParsedSubObject(form)
        Dim lit5 As LiteralControl = BuildLiteral19()
        parser.AddParsedSubObject(lit5)
        Dim footPanel As Panel = BuildPnlClFoot()
        parser.AddParsedSubObject(footPanel)
        Dim lit6 As LiteralControl = BuildLiteral21()
        parser.AddParsedSubObject(lit6)
    End Sub

    ''' <summary>
    ''' The base runs first, then the tree is built. Every control and its handlers therefore exist
    ''' before the Init phase reaches them.
    ''' </summary>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildTree(Me)
    End Sub
End Class
End Namespace
