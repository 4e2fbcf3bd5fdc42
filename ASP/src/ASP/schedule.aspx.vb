' Builds the control tree of the schedule page in code, filling in the controls that its base
' class `schedule` refers to. `FrameworkInitialize` calls `BuildControlTree`, which adds the head
' and a form to the page. `BuildForm` then adds, in render order, the script manager, form
' decorator, hidden field, main menu, the calendar, day and month views, the schedule info and a
' window manager. Each `Build*` method creates one control, stores it in the matching base-class
' field, applies the theme skin and sets its properties. The parent then attaches the control
' through `IParserAccessor.AddParsedSubObject`, so the order of those calls is the order of
' output.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Infragistics.WebUI.WebSchedule
Imports Telerik.Web.UI

Namespace ASP
''' <summary>
''' Derives from `schedule`, whose fields (`tbMain`, `info`, `rsm` and the others) and event
''' handlers are assigned and wired here. The page-building logic lives in `schedule`, and this
''' class only creates the markup side.
''' </summary>
Public Class schedule_aspx
    Inherits schedule

    ''' <summary>
    ''' Runs before `FrameworkInitialize`, so the virtual path is set before any control is built.
    ''' </summary>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/schedule.aspx"
        ' `ScriptTimeout` is measured in seconds. This value is set every time a page instance is
        ' created.
        Server.ScriptTimeout = 30000000
    End Sub

    Private Function BuildDocumentStartLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        Return c
    End Function

    Private Function BuildTitleLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        Return c
    End Function

    ''' <summary>
    ''' The title's text is added as a parsed child rather than through `Text`, the same way the
    ''' parser treats inline markup.
    ''' </summary>
    Private Function BuildTitle() As HtmlTitle
        Dim c As New HtmlTitle()
        Dim text As LiteralControl = BuildTitleLiteral()
        ' `AddParsedSubObject` is reached through the interface because `IParserAccessor` is
        ' implemented explicitly on controls.
        Dim parser As IParserAccessor = c
        parser.AddParsedSubObject(text)
        Return c
    End Function

    Private Function BuildHeadContentLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        Return c
    End Function

    ''' <summary>
    ''' The title is added before the head literal, so the `&lt;title&gt;` renders first inside
    ''' `&lt;head&gt;`.
    ''' </summary>
    Private Function BuildHead() As HtmlHead
        Dim c As New HtmlHead()
        Dim title As HtmlTitle = BuildTitle()
        Dim parser As IParserAccessor = c
        parser.AddParsedSubObject(title)
        Dim content As LiteralControl = BuildHeadContentLiteral()
        parser.AddParsedSubObject(content)
        Return c
    End Function

    Private Function BuildAfterHeadLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        Return c
    End Function

    Private Function BuildFormStartLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        Return c
    End Function

    ''' <summary>
    ''' This control goes into the form before every Telerik control after it, since
    ''' script-registering controls look for a script manager that is already on the page.
    ''' </summary>
    Private Function BuildScriptManager() As RadScriptManager
        Dim c As New RadScriptManager()
        ' The base-class field is set at once, so code in `schedule` can reach the control once
        ' the tree is built.
        rsm = c
        c.ID = "rsm"
        Return c
    End Function

    Private Function BuildAfterScriptManagerLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        Return c
    End Function

    Private Function BuildFormDecorator() As RadFormDecorator
        Dim c As New RadFormDecorator()
        rfd = c
        ' The skin is applied before any property is set, so each explicit assignment that follows
        ' overrides the theme value for that property.
        c.ApplyStyleSheetSkin(Me)
        c.ID = "rfd"
        Return c
    End Function

    Private Function BuildAfterDecoratorLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        Return c
    End Function

    ''' <summary>
    ''' Hidden input `activeuserid`. Its value round-trips with each postback and can be read by
    ''' server code through the base-class field.
    ''' </summary>
    Private Function BuildActiveUserId() As HtmlInputHidden
        Dim c As New HtmlInputHidden()
        activeuserid = c
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.ID = "activeuserid"
        Return c
    End Function

    Private Function BuildAfterActiveUserIdLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        Return c
    End Function

    ''' <summary>
    ''' Shared settings for how the main menu's dropdowns close: an OutQuint easing over 200
    ''' milliseconds.
    ''' </summary>
    Private Sub ApplyCollapseAnimation(ByVal settings As AnimationSettings)
        settings.Type = AnimationType.OutQuint
        settings.Duration = 200
    End Sub

    ''' <summary>
    ''' Each of these top-level menu items follows the same pattern: store the field, skin it, then
    ''' set value, image and tooltip. `tbMain_ItemClick` receives the item that was clicked.
    ''' </summary>
    Private Function BuildMruItem() As RadMenuItem
        Dim c As New RadMenuItem()
        mnuMRU = c
        c.ApplyStyleSheetSkin(Me)
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.Value = ""
        c.ImageUrl = ""
        c.ToolTip = ""
        Return c
    End Function

    Private Function BuildWikiItem() As RadMenuItem
        Dim c As New RadMenuItem()
        mnuWiki = c
        c.ApplyStyleSheetSkin(Me)
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.Value = ""
        c.ImageUrl = ""
        c.ToolTip = ""
        Return c
    End Function

    Private Function BuildSchedUserTemplateStartLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        c.TemplateControl = Me
        Return c
    End Function

    ''' <summary>
    ''' Created anew each time the item template is instantiated. No base-class field is assigned,
    ''' unlike the top-level builders, so the list is only part of the menu item's own controls.
    ''' </summary>
    Private Function BuildSchedUsersList() As DropDownList
        Dim c As New DropDownList()
        c.TemplateControl = Me
        c.ApplyStyleSheetSkin(Me)
        c.ID = "cbSchedUsers"
        ' `AutoPostBack` makes a change of selection submit the form at once, which raises
        ' `SelectedIndexChanged` on the server.
        c.AutoPostBack = True
        c.EnableViewState = True
        ' The handler is declared in `schedule`. Because it is attached when the template is
        ' instantiated, every instance of the list is wired.
        AddHandler c.SelectedIndexChanged, AddressOf cbSchedUsers_SelectedIndexChanged
        Return c
    End Function

    Private Function BuildSchedUserTemplateEndLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        c.TemplateControl = Me
        Return c
    End Function

    ''' <summary>
    ''' Matches the `BuildTemplateMethod` delegate: the menu calls it with the item's container and
    ''' it adds start text, the user list and end text in that order.
    ''' </summary>
    Private Sub BuildSchedUserTemplate(ByVal container As Control)
        Dim startText As LiteralControl = BuildSchedUserTemplateStartLiteral()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(startText)
        Dim users As DropDownList = BuildSchedUsersList()
        parser.AddParsedSubObject(users)
        Dim endText As LiteralControl = BuildSchedUserTemplateEndLiteral()
        parser.AddParsedSubObject(endText)
    End Sub

    ''' <summary>
    ''' Unlike the other items, this one renders its template instead of text or an image, so the
    ''' user picker appears inline in the menu bar.
    ''' </summary>
    Private Function BuildSchedUserItem() As RadMenuItem
        Dim c As New RadMenuItem()
        mnuSchedUser = c
        c.ApplyStyleSheetSkin(Me)
        ' `CompiledTemplateBuilder` wraps the method, and the template's controls are created only
        ' when the menu instantiates the template, not here.
        c.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildSchedUserTemplate))
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.Value = ""
        ' The fixed width of 200 pixels keeps the embedded dropdown from resizing the menu bar.
        c.Width = New Unit(200.0R, UnitType.Pixel)
        Return c
    End Function

    Private Function BuildNewsmItem() As RadMenuItem
        Dim c As New RadMenuItem()
        mnuNewsm = c
        c.ApplyStyleSheetSkin(Me)
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.ImageUrl = ""
        c.Value = ""
        c.ToolTip = ""
        Return c
    End Function

    Private Function BuildMenuItem1() As RadMenuItem
        Dim c As New RadMenuItem()
        RadMenuItem1 = c
        c.ApplyStyleSheetSkin(Me)
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.ImageUrl = ""
        c.Value = ""
        c.ToolTip = ""
        Return c
    End Function

    Private Function BuildRefreshItem() As RadMenuItem
        Dim c As New RadMenuItem()
        mnuRefresh = c
        c.ApplyStyleSheetSkin(Me)
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.ImageUrl = ""
        c.Value = ""
        c.ToolTip = ""
        Return c
    End Function

    Private Function BuildRepeatTemplateStartLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        c.TemplateControl = Me
        Return c
    End Function

    ''' <summary>
    ''' `txtRepeat` is 75 pixels wide and, like `cbSchedUsers`, exists only inside the template of
    ''' `RadMenuItem3`.
    ''' </summary>
    Private Function BuildRepeatTextBox() As TextBox
        Dim c As New TextBox()
        c.TemplateControl = Me
        c.ApplyStyleSheetSkin(Me)
        c.ID = "txtRepeat"
        c.Width = New Unit(75.0R, UnitType.Pixel)
        Return c
    End Function

    Private Function BuildRepeatTemplateEndLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        c.TemplateControl = Me
        Return c
    End Function

    ''' <summary>
    ''' Same shape as `BuildSchedUserTemplate`: start text, the text box, then end text, added in
    ''' order to the container.
    ''' </summary>
    Private Sub BuildRepeatTemplate(ByVal container As Control)
        Dim startText As LiteralControl = BuildRepeatTemplateStartLiteral()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(startText)
        Dim repeat As TextBox = BuildRepeatTextBox()
        parser.AddParsedSubObject(repeat)
        Dim endText As LiteralControl = BuildRepeatTemplateEndLiteral()
        parser.AddParsedSubObject(endText)
    End Sub

    ''' <summary>
    ''' A templated item holding the `txtRepeat` box. It sets no image or tooltip because its
    ''' content comes from the template.
    ''' </summary>
    Private Function BuildMenuItem3() As RadMenuItem
        Dim c As New RadMenuItem()
        RadMenuItem3 = c
        c.ApplyStyleSheetSkin(Me)
        c.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildRepeatTemplate))
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.Value = ""
        Return c
    End Function

    Private Function BuildMenuItem4() As RadMenuItem
        Dim c As New RadMenuItem()
        RadMenuItem4 = c
        c.ApplyStyleSheetSkin(Me)
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.ImageUrl = ""
        c.Value = ""
        Return c
    End Function

    Private Function BuildMenuItem5() As RadMenuItem
        Dim c As New RadMenuItem()
        RadMenuItem5 = c
        c.ApplyStyleSheetSkin(Me)
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.ImageUrl = ""
        c.Value = ""
        Return c
    End Function

    Private Function BuildMenuItem13() As RadMenuItem
        Dim c As New RadMenuItem()
        RadMenuItem13 = c
        c.ApplyStyleSheetSkin(Me)
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.ImageUrl = ""
        c.Value = ""
        Return c
    End Function

    ''' <summary>
    ''' The six child items 7 to 12 set `Text` instead of an image, so the submenu they drop down
    ''' from shows as a text list.
    ''' </summary>
    Private Function BuildMenuItem7() As RadMenuItem
        Dim c As New RadMenuItem()
        RadMenuItem7 = c
        c.ApplyStyleSheetSkin(Me)
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.Value = ""
        c.Text = ""
        Return c
    End Function

    Private Function BuildMenuItem8() As RadMenuItem
        Dim c As New RadMenuItem()
        RadMenuItem8 = c
        c.ApplyStyleSheetSkin(Me)
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.Value = ""
        c.Text = ""
        Return c
    End Function

    Private Function BuildMenuItem9() As RadMenuItem
        Dim c As New RadMenuItem()
        RadMenuItem9 = c
        c.ApplyStyleSheetSkin(Me)
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.Value = ""
        c.Text = ""
        Return c
    End Function

    Private Function BuildMenuItem10() As RadMenuItem
        Dim c As New RadMenuItem()
        RadMenuItem10 = c
        c.ApplyStyleSheetSkin(Me)
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.Value = ""
        c.Text = ""
        Return c
    End Function

    Private Function BuildMenuItem11() As RadMenuItem
        Dim c As New RadMenuItem()
        RadMenuItem11 = c
        c.ApplyStyleSheetSkin(Me)
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.Value = ""
        c.Text = ""
        Return c
    End Function

    Private Function BuildMenuItem12() As RadMenuItem
        Dim c As New RadMenuItem()
        RadMenuItem12 = c
        c.ApplyStyleSheetSkin(Me)
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.Value = ""
        c.Text = ""
        Return c
    End Function

    ''' <summary>
    ''' Children appear in the order they are added here: items 7, 8, 9, 10, 11 and then 12.
    ''' </summary>
    Private Sub BuildMenuItem6Items(ByVal items As RadMenuItemCollection)
        Dim item7 As RadMenuItem = BuildMenuItem7()
        items.Add(item7)
        Dim item8 As RadMenuItem = BuildMenuItem8()
        items.Add(item8)
        Dim item9 As RadMenuItem = BuildMenuItem9()
        items.Add(item9)
        Dim item10 As RadMenuItem = BuildMenuItem10()
        items.Add(item10)
        Dim item11 As RadMenuItem = BuildMenuItem11()
        items.Add(item11)
        Dim item12 As RadMenuItem = BuildMenuItem12()
        items.Add(item12)
    End Sub

    ''' <summary>
    ''' The only top-level item with children. `BuildMenuItem6Items` fills its `Items` collection
    ''' after its own properties are set.
    ''' </summary>
    Private Function BuildMenuItem6() As RadMenuItem
        Dim c As New RadMenuItem()
        RadMenuItem6 = c
        c.ApplyStyleSheetSkin(Me)
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.Value = ""
        c.ImageUrl = ""
        c.ToolTip = ""
        BuildMenuItem6Items(c.Items)
        Return c
    End Function

    ''' <summary>
    ''' Eleven top-level items, left to right in this order: mru, wiki, the user picker, newsm, item
    ''' 1, refresh, the repeat box, items 4, 5 and 13, then the item with the submenu.
    ''' </summary>
    Private Sub BuildMainMenuItems(ByVal items As RadMenuItemCollection)
        Dim mru As RadMenuItem = BuildMruItem()
        items.Add(mru)
        Dim wiki As RadMenuItem = BuildWikiItem()
        items.Add(wiki)
        Dim schedUser As RadMenuItem = BuildSchedUserItem()
        items.Add(schedUser)
        Dim newsm As RadMenuItem = BuildNewsmItem()
        items.Add(newsm)
        Dim item1 As RadMenuItem = BuildMenuItem1()
        items.Add(item1)
        Dim refresh As RadMenuItem = BuildRefreshItem()
        items.Add(refresh)
        Dim item3 As RadMenuItem = BuildMenuItem3()
        items.Add(item3)
        Dim item4 As RadMenuItem = BuildMenuItem4()
        items.Add(item4)
        Dim item5 As RadMenuItem = BuildMenuItem5()
        items.Add(item5)
        Dim item13 As RadMenuItem = BuildMenuItem13()
        items.Add(item13)
        Dim item6 As RadMenuItem = BuildMenuItem6()
        items.Add(item6)
    End Sub

    ''' <summary>
    ''' The menu bar spans the full width of the form. Its items and click handler are attached
    ''' after the skin and animation settings.
    ''' </summary>
    Private Function BuildMainMenu() As RadMenu
        Dim c As New RadMenu()
        tbMain = c
        c.ApplyStyleSheetSkin(Me)
        c.Width = New Unit(100.0R, UnitType.Percentage)
        c.ID = "tbMain"
        c.OnClientItemClicking = ""
        ApplyCollapseAnimation(c.CollapseAnimation)
        BuildMainMenuItems(c.Items)
        ' Server clicks on any item, the nested ones included, go to `tbMain_ItemClick` in the
        ' base class.
        AddHandler c.ItemClick, AddressOf tbMain_ItemClick
        Return c
    End Function

    Private Function BuildAfterMenuLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        Return c
    End Function

    ''' <summary>
    ''' Each view finds its schedule data through `WebScheduleInfoID`. The value "info" must match
    ''' the ID given in `BuildScheduleInfo`, or the view has no data source.
    ''' </summary>
    Private Function BuildCalendarView() As WebCalendarView
        Dim c As New WebCalendarView()
        WebCalendarView1 = c
        c.ApplyStyleSheetSkin(Me)
        c.ID = "WebCalendarView1"
        c.WebScheduleInfoID = "info"
        c.Width = New Unit(100.0R, UnitType.Percentage)
        Return c
    End Function

    Private Function BuildAfterCalendarLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        Return c
    End Function

    ''' <summary>
    ''' The day view fills the full width at 610 pixels high, with navigation buttons and caption
    ''' header hidden, so the page's own controls drive navigation.
    ''' </summary>
    Private Function BuildDayView() As WebDayView
        Dim c As New WebDayView()
        WebDayView1 = c
        c.ApplyStyleSheetSkin(Me)
        c.ID = "WebDayView1"
        c.WebScheduleInfoID = "info"
        c.Width = New Unit(100.0R, UnitType.Percentage)
        c.Height = New Unit(610.0R, UnitType.Pixel)
        c.NavigationButtonsVisible = False
        ' Ten-minute slots give six rows per hour, 144 for a full day, inside the 610-pixel
        ' height.
        c.TimeSlotInterval = TimeSlotInterval.TenMinutes
        c.CaptionHeaderVisible = False
        Return c
    End Function

    Private Function BuildAfterDayViewLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        Return c
    End Function

    ''' <summary>
    ''' The month view is 800 pixels high and hides week numbers and navigation buttons. It shares
    ''' the "info" source with the other two views.
    ''' </summary>
    Private Function BuildMonthView() As WebMonthView
        Dim c As New WebMonthView()
        WebMonthView1 = c
        c.ApplyStyleSheetSkin(Me)
        c.ID = "WebMonthView1"
        c.WebScheduleInfoID = "info"
        c.WeekNumbersVisible = False
        c.NavigationButtonsVisible = False
        c.Width = New Unit(100.0R, UnitType.Percentage)
        c.Height = New Unit(800.0R, UnitType.Pixel)
        CType(c, IAttributeAccessor).SetAttribute("", "")
        Return c
    End Function

    Private Function BuildAfterMonthViewLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        Return c
    End Function

    ''' <summary>
    ''' Sets the client-side handler name that the schedule info runs when its activity dialog is
    ''' about to open.
    ''' </summary>
    Private Sub ApplyInfoClientEvents(ByVal clientEvents As WebScheduleInfoClientEvents)
        clientEvents.ActivityDialogOpening = ""
    End Sub

    ''' <summary>
    ''' The shared data component for the three views. It is added after them in the form, and they
    ''' locate it by the ID "info", not by position.
    ''' </summary>
    Private Function BuildScheduleInfo() As WebScheduleInfo
        Dim c As New WebScheduleInfo()
        info = c
        c.ApplyStyleSheetSkin(Me)
        c.ID = "info"
        c.StyleSheetDirectory = ""
        ' Reminders are off and smart callbacks are on, so view updates go through callbacks
        ' instead of full postbacks.
        c.EnableReminders = False
        c.EnableSmartCallbacks = True
        ApplyInfoClientEvents(c.ClientEvents)
        Return c
    End Function

    Private Function BuildAfterInfoLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        Return c
    End Function

    ''' <summary>
    ''' The single window managed by `rwm`. Its `Left` and `Top` are set to `Unit.Empty`, so no
    ''' fixed position is given here.
    ''' </summary>
    Private Function BuildWindow() As RadWindow
        Dim c As New RadWindow()
        RadWindow1 = c
        c.ApplyStyleSheetSkin(Me)
        c.ID = "RadWindow1"
        c.Left = Unit.Empty
        c.NavigateUrl = ""
        c.Skin = ""
        CType(c, IAttributeAccessor).SetAttribute("", "")
        c.Title = ""
        c.Top = Unit.Empty
        Return c
    End Function

    ''' <summary>
    ''' The window is added to the manager's `Windows` collection rather than to the form, so the
    ''' manager owns and renders it.
    ''' </summary>
    Private Sub BuildWindows(ByVal windows As WindowCollection)
        Dim window As RadWindow = BuildWindow()
        windows.Add(window)
    End Sub

    Private Function BuildWindowManager() As RadWindowManager
        Dim c As New RadWindowManager()
        rwm = c
        c.ApplyStyleSheetSkin(Me)
        c.ID = "rwm"
        BuildWindows(c.Windows)
        Return c
    End Function

    Private Function BuildFormEndLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        Return c
    End Function

    ''' <summary>
    ''' Builds the form's contents in render order. Every `Build*` call is followed straight away by
    ''' `AddParsedSubObject`, so moving a pair moves that control's output.
    ''' </summary>
    Private Function BuildForm() As HtmlForm
        Dim c As New HtmlForm()
        form1 = c
        c.ID = "form1"
        Dim formStart As LiteralControl = BuildFormStartLiteral()
        Dim parser As IParserAccessor = c
        parser.AddParsedSubObject(formStart)
        ' The script manager is placed ahead of the decorator, menu, views and window manager that
        ' follow it in the form.
        Dim scriptManager As RadScriptManager = BuildScriptManager()
        parser.AddParsedSubObject(scriptManager)
        Dim afterScriptManager As LiteralControl = BuildAfterScriptManagerLiteral()
        parser.AddParsedSubObject(afterScriptManager)
        Dim decorator As RadFormDecorator = BuildFormDecorator()
        parser.AddParsedSubObject(decorator)
        Dim afterDecorator As LiteralControl = BuildAfterDecoratorLiteral()
        parser.AddParsedSubObject(afterDecorator)
        Dim userId As HtmlInputHidden = BuildActiveUserId()
        parser.AddParsedSubObject(userId)
        Dim afterUserId As LiteralControl = BuildAfterActiveUserIdLiteral()
        parser.AddParsedSubObject(afterUserId)
        Dim mainMenu As RadMenu = BuildMainMenu()
        parser.AddParsedSubObject(mainMenu)
        Dim afterMenu As LiteralControl = BuildAfterMenuLiteral()
        parser.AddParsedSubObject(afterMenu)
        Dim calendarView As WebCalendarView = BuildCalendarView()
        parser.AddParsedSubObject(calendarView)
        Dim afterCalendar As LiteralControl = BuildAfterCalendarLiteral()
        parser.AddParsedSubObject(afterCalendar)
        Dim dayView As WebDayView = BuildDayView()
        parser.AddParsedSubObject(dayView)
        Dim afterDayView As LiteralControl = BuildAfterDayViewLiteral()
        parser.AddParsedSubObject(afterDayView)
        Dim monthView As WebMonthView = BuildMonthView()
        parser.AddParsedSubObject(monthView)
        Dim afterMonthView As LiteralControl = BuildAfterMonthViewLiteral()
        parser.AddParsedSubObject(afterMonthView)
        ' The schedule info is added after the views that name it. The link between them is by ID,
        ' so this order does not break it.
        Dim scheduleInfo As WebScheduleInfo = BuildScheduleInfo()
        parser.AddParsedSubObject(scheduleInfo)
        Dim afterInfo As LiteralControl = BuildAfterInfoLiteral()
        parser.AddParsedSubObject(afterInfo)
        Dim windowManager As RadWindowManager = BuildWindowManager()
        parser.AddParsedSubObject(windowManager)
        Dim formEnd As LiteralControl = BuildFormEndLiteral()
        parser.AddParsedSubObject(formEnd)
        Return c
    End Function

    Private Function BuildDocumentEndLiteral() As LiteralControl
        Dim c As New LiteralControl("")
        Return c
    End Function

    ''' <summary>
    ''' Sets page-wide options first, then adds the document start, head, a literal, the form and
    ''' the document end to the page in order.
    ''' </summary>
    Private Sub BuildControlTree(ByVal page As schedule_aspx)
        ' Turned off before any control exists, so postback values such as a changed
        ' `cbSchedUsers` selection are not checked against what was rendered.
        page.EnableEventValidation = False
        ' Culture is set before any control is created, so controls built here see the request
        ' culture.
        InitializeCulture()
        Dim documentStart As LiteralControl = BuildDocumentStartLiteral()
        Dim parser As IParserAccessor = page
        parser.AddParsedSubObject(documentStart)
        Dim head As HtmlHead = BuildHead()
        parser.AddParsedSubObject(head)
        Dim afterHead As LiteralControl = BuildAfterHeadLiteral()
        parser.AddParsedSubObject(afterHead)
        Dim form As HtmlForm = BuildForm()
        parser.AddParsedSubObject(form)
        Dim documentEnd As LiteralControl = BuildDocumentEndLiteral()
        parser.AddParsedSubObject(documentEnd)
    End Sub

    ''' <summary>
    ''' The framework calls this during page construction, before `Init`. The base class goes first,
    ''' then the whole tree is built, so all base-class fields are set before any page event runs.
    ''' </summary>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildControlTree(Me)
    End Sub

    ''' <summary>
    ''' Returns the same constant for every instance. ASP.NET uses a page's type hash code when
    ''' handling its view state.
    ''' </summary>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1226891674
    End Function

    ''' <summary>
    ''' Passes the request straight to the base `Page` pipeline, which runs the page life cycle over
    ''' the tree built above.
    ''' </summary>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
