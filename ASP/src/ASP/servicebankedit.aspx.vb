Imports System.Reflection
Imports System.Web.UI
Imports Telerik.Web.UI


Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class servicebankedit_aspx
        Inherits ServiceBankEdit
        Implements System.Web.IHttpHandler

        ''' <summary>
        ''' These shared fields are filled by the first instance and reused by every later request
        ''' for this page.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' The virtual path is set before any other setup, because later steps resolve paths
            ' relative to it.
            Me.AppRelativeVirtualPath = ""
            ' Only the first construction reads the string resource and builds the dependency
            ' list. Later instances skip it.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' VB arrays are declared by upper bound, so (1) gives two elements.
                Dim dependencies(1) As String
                dependencies(0) = ""
                dependencies(1) = ""
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is in seconds and applies to each request. 30,000,000 s / 86,400 s per
            ' day is about 347 days. ASP.NET enforces the limit only when the application is not
            ' compiled in debug mode.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' The helper is looked up once per application domain when the type initializes. If the
        ''' lookup finds nothing, the field stays Nothing and every trace call below does nothing.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("")

        <DebuggerNonUserCode()>
        Private Function BuildPageStartLiteral() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            ' The array has five slots, 0 to 4. Slot 1 is always left Nothing. Slots 2 and 3 carry
            ' integers passed through unchanged. Slot 4 is True for every literal and False for
            ' every other control.
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 261
            parameters(3) = 170
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As MethodInfo
            ' With throwOnError False, a missing type yields Nothing instead of an exception.
            Dim helperType As System.Type = System.Type.GetType("", False, False)
            If helperType IsNot Nothing Then
                ' GetMethod returns Nothing when no public method has that name. It throws
                ' AmbiguousMatchException if several overloads share it.
                Return helperType.GetMethod(helperName)
            End If
            Return Nothing
        End Function

        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                ' Invoke is given no target, so the method must be Shared. Any exception it raises
                ' comes back wrapped in TargetInvocationException and aborts building the control
                ' tree.
                Dim result As Object = __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildTitleText() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 465
            parameters(3) = 13
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlControls.HtmlTitle
            Dim c As HtmlControls.HtmlTitle = New HtmlControls.HtmlTitle()
            Dim text As LiteralControl = BuildTitleText()
            ' AddParsedSubObject appends to the control's children. Call order is render order.
            Dim parser As IParserAccessor = CType(c, IParserAccessor)
            parser.AddParsedSubObject(text)
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 458
            parameters(3) = 28
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHead() As HtmlControls.HtmlHead
            Dim c As HtmlControls.HtmlHead = New HtmlControls.HtmlHead("")
            Dim title As HtmlControls.HtmlTitle = BuildTitle()
            Dim parser As IParserAccessor = CType(c, IParserAccessor)
            parser.AddParsedSubObject(title)
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 431
            parameters(3) = 64
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHeadEndLiteral() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 495
            parameters(3) = 14
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormLiteral1() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 541
            parameters(3) = 6
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildScriptManager() As RadScriptManager
            Dim c As RadScriptManager = New RadScriptManager()
            ' The field is set before the control is configured, so it refers to the same instance
            ' that goes into the tree.
            rsm = c
            c.ID = ""
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 547
            parameters(3) = 83
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormLiteral2() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 630
            parameters(3) = 6
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormDecorator() As RadFormDecorator
            Dim c As RadFormDecorator = New RadFormDecorator()
            rfd = c
            ' The stylesheet theme skin is applied before any property is set here. Values set
            ' afterwards override the skin, and moving this call later would let the skin
            ' overwrite them.
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 636
            parameters(3) = 52
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormLiteral3() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 688
            parameters(3) = 6
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildGridUpdatedControl() As AjaxUpdatedControl
            Dim c As AjaxUpdatedControl = New AjaxUpdatedControl()
            ' ControlID names the control to refresh and LoadingPanelID the panel to show while it
            ' updates.
            c.ControlID = ""
            c.LoadingPanelID = ""
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildGridUpdatedControls(ByVal updatedControls As AjaxUpdatedControlsCollection)
            Dim c As AjaxUpdatedControl = BuildGridUpdatedControl()
            Dim index As Integer = updatedControls.Add(c)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildGridAjaxSetting() As AjaxSetting
            Dim c As AjaxSetting = New AjaxSetting()
            c.AjaxControlID = ""
            ' When the control named by AjaxControlID posts back, only the controls listed here
            ' are re-rendered. Each shows the given loading panel while it waits.
            Me.BuildGridUpdatedControls(c.UpdatedControls)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildAjaxSettings(ByVal settings As AjaxSettingsCollection)
            Dim c As AjaxSetting = BuildGridAjaxSetting()
            settings.Add(c)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildAjaxManager() As RadAjaxManager
            Dim c As RadAjaxManager = New RadAjaxManager()
            ram = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            ' With AJAX off, the settings above are ignored and every postback reloads the whole
            ' page.
            c.EnableAJAX = True
            Me.BuildAjaxSettings(c.AjaxSettings)
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 694
            parameters(3) = 424
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormLiteral4() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 1118
            parameters(3) = 6
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLoadingPanelContent() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 1207
            parameters(3) = 71
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLoadingPanel() As RadAjaxLoadingPanel
            Dim c As RadAjaxLoadingPanel = New RadAjaxLoadingPanel()
            ajload = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            ' The loading panel is a fixed 75 by 75 pixel box.
            c.Height = New WebControls.Unit(75.0R, WebControls.UnitType.Pixel)
            c.Width = New WebControls.Unit(75.0R, WebControls.UnitType.Pixel)
            Dim content As LiteralControl = BuildLoadingPanelContent()
            Dim parser As IParserAccessor = CType(c, IParserAccessor)
            parser.AddParsedSubObject(content)
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 1124
            parameters(3) = 184
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormLiteral5() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 1308
            parameters(3) = 107
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildPrintItem() As RadMenuItem
            Dim c As RadMenuItem = New RadMenuItem()
            print = c
            c.ApplyStyleSheetSkin(Me)
            ' IAttributeAccessor adds a raw attribute to the rendered item without going through a
            ' typed property.
            CType(c, IAttributeAccessor).SetAttribute("", "")
            c.Value = ""
            c.ImageUrl = ""
            c.ToolTip = ""
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 1531
            parameters(3) = 194
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRefreshItem() As RadMenuItem
            Dim c As RadMenuItem = New RadMenuItem()
            mnuRefresh = c
            c.ApplyStyleSheetSkin(Me)
            CType(c, IAttributeAccessor).SetAttribute("", "")
            c.ImageUrl = ""
            c.Value = ""
            c.ToolTip = ""
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 1747
            parameters(3) = 205
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildMenuItems(ByVal items As RadMenuItemCollection)
            ' Print comes before refresh in the menu.
            Dim printItem As RadMenuItem = BuildPrintItem()
            items.Add(printItem)
            Dim refreshItem As RadMenuItem = BuildRefreshItem()
            items.Add(refreshItem)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildMenu() As RadMenu
            Dim c As RadMenu = New RadMenu()
            mnu = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            Me.BuildMenuItems(c.Items)
            ' Both menu items go to this one click handler. Each item carries its own Value.
            AddHandler c.ItemClick, AddressOf mnu_ItemClick
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 1415
            parameters(3) = 595
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormLiteral6() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 2010
            parameters(3) = 78
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildCommandLiteral1() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            ' Controls built for a template are tied to the page so relative URLs and binding
            ' expressions resolve against it.
            c.TemplateControl = Me
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 2491
            parameters(3) = 26
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildCommandLinkText() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 2639
            parameters(3) = 77
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildCommandLink() As WebControls.LinkButton
            Dim c As WebControls.LinkButton = New WebControls.LinkButton()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            c.CommandName = ""
            Dim text As LiteralControl = BuildCommandLinkText()
            Dim parser As IParserAccessor = CType(c, IParserAccessor)
            parser.AddParsedSubObject(text)
            AddHandler c.DataBinding, AddressOf __DataBinding__control22
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 2517
            parameters(3) = 216
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        ''' <summary>
        ''' Visibility is computed here at bind time, not set once, because the insert state changes
        ''' between requests.
        ''' </summary>
        Public Sub __DataBinding__control22(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim target As WebControls.LinkButton = CType(sender, WebControls.LinkButton)
            Dim container As GridItem = CType(CObj(target.BindingContainer), GridItem)
            ' The link shows only while no insert form is open in the master table. The check runs
            ' on every data bind, so the link hides when an insert starts and returns once the
            ' grid rebinds after the insert finishes or is cancelled.
            target.Visible = Not Grid.MasterTableView.IsItemInserted
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildCommandLiteral2() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            c.TemplateControl = Me
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 2733
            parameters(3) = 22
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        ''' <summary>
        ''' Builds the command bar content: text, the link, text. It runs once for each command item
        ''' the grid creates.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildCommandItemTemplate(ByVal container As Control)
            Dim literal1 As LiteralControl = BuildCommandLiteral1()
            Dim parser As IParserAccessor = CType(container, IParserAccessor)
            parser.AddParsedSubObject(literal1)
            Dim link As WebControls.LinkButton = BuildCommandLink()
            parser.AddParsedSubObject(link)
            Dim literal2 As LiteralControl = BuildCommandLiteral2()
            parser.AddParsedSubObject(literal2)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildEditLiteral1() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            c.TemplateControl = Me
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 2907
            parameters(3) = 124
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLabel1() As WebControls.Label
            Dim c As WebControls.Label = New WebControls.Label()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            ' Each label fills the full width of its container. The first text box takes half.
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            c.Text = ""
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 3031
            parameters(3) = 93
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLiteral2() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            c.TemplateControl = Me
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 3124
            parameters(3) = 38
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditTextBox1() As WebControls.TextBox
            Dim c As WebControls.TextBox = New WebControls.TextBox()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            c.Width = New WebControls.Unit(50.0R, WebControls.UnitType.Percentage)
            ' With view state off, the posted value still reaches Text on postback. A value set in
            ' code is lost on the next request unless it is set again.
            c.EnableViewState = False
            ' Rows takes effect only because TextMode is MultiLine; a single-line box ignores it.
            c.Rows = 5
            c.TextMode = WebControls.TextBoxMode.MultiLine
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 3162
            parameters(3) = 150
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLiteral3() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            c.TemplateControl = Me
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 3312
            parameters(3) = 129
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLabel2() As WebControls.Label
            Dim c As WebControls.Label = New WebControls.Label()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            c.Text = ""
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 3441
            parameters(3) = 90
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLiteral4() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            c.TemplateControl = Me
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 3531
            parameters(3) = 38
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditTextBox2() As WebControls.TextBox
            Dim c As WebControls.TextBox = New WebControls.TextBox()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            ' The same view state rule applies to the other text boxes in the form.
            c.EnableViewState = False
            c.ID = ""
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 3569
            parameters(3) = 70
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLiteral5() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            c.TemplateControl = Me
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 3639
            parameters(3) = 129
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLabel3() As WebControls.Label
            Dim c As WebControls.Label = New WebControls.Label()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            c.Text = ""
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 3768
            parameters(3) = 87
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLiteral6() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            c.TemplateControl = Me
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 3855
            parameters(3) = 38
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditTextBox3() As WebControls.TextBox
            Dim c As WebControls.TextBox = New WebControls.TextBox()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.EnableViewState = False
            c.ID = ""
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 3893
            parameters(3) = 67
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLiteral7() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            c.TemplateControl = Me
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 3960
            parameters(3) = 129
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLabel4() As WebControls.Label
            Dim c As WebControls.Label = New WebControls.Label()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            c.Text = ""
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 4089
            parameters(3) = 91
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLiteral8() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            c.TemplateControl = Me
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 4180
            parameters(3) = 38
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditTextBox4() As WebControls.TextBox
            Dim c As WebControls.TextBox = New WebControls.TextBox()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.EnableViewState = False
            c.ID = ""
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 4218
            parameters(3) = 71
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLiteral9() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            c.TemplateControl = Me
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 4289
            parameters(3) = 129
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLabel5() As WebControls.Label
            Dim c As WebControls.Label = New WebControls.Label()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            c.Text = ""
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 4418
            parameters(3) = 95
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLiteral10() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            c.TemplateControl = Me
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 4513
            parameters(3) = 38
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildTimeView(ByVal timeView As RadTimeView)
            timeView.ShowHeader = False
            ' Start, interval and end are parsed every time the picker is built. A malformed value
            ' throws FormatException while the tree is being built and fails the request.
            timeView.StartTime = System.TimeSpan.Parse("")
            timeView.Interval = System.TimeSpan.Parse("")
            timeView.EndTime = System.TimeSpan.Parse("")
            ' Times are laid out in 4 columns. For example, 12 times fill 3 rows.
            timeView.Columns = 4
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildEditDatePicker() As RadDateTimePicker
            Dim c As RadDateTimePicker = New RadDateTimePicker()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            ' The picker does not accept a date later than 1 January 2999 at midnight.
            c.MaxDate = New System.DateTime(2999, 1, 1, 0, 0, 0, 0)
            Me.BuildTimeView(c.TimeView)
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 4551
            parameters(3) = 346
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLiteral11() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            c.TemplateControl = Me
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 4897
            parameters(3) = 74
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditButton1() As WebControls.ImageButton
            Dim c As WebControls.ImageButton = New WebControls.ImageButton()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            ' Validation is skipped for this button, so its command posts back even when inputs
            ' fail validation.
            c.CausesValidation = False
            c.CommandName = ""
            c.ImageUrl = ""
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 4971
            parameters(3) = 163
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLiteral12() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            c.TemplateControl = Me
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 5134
            parameters(3) = 34
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditButton2() As WebControls.ImageButton
            Dim c As WebControls.ImageButton = New WebControls.ImageButton()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            ' This button also skips validation.
            c.CausesValidation = False
            c.CommandName = ""
            c.ImageUrl = ""
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 5168
            parameters(3) = 167
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEditLiteral13() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            c.TemplateControl = Me
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 5335
            parameters(3) = 62
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        ''' <summary>
        ''' This runs once per edit or insert form. It builds fresh controls each time: five label
        ''' and input pairs, a date-time picker, two image buttons, with text between them. Repeated
        ''' IDs across instances stay distinct because each form is its own naming container.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildEditFormTemplate(ByVal container As Control)
            Dim literal1 As LiteralControl = BuildEditLiteral1()
            Dim parser As IParserAccessor = CType(container, IParserAccessor)
            parser.AddParsedSubObject(literal1)
            Dim label1 As WebControls.Label = BuildEditLabel1()
            parser.AddParsedSubObject(label1)
            Dim literal2 As LiteralControl = BuildEditLiteral2()
            parser.AddParsedSubObject(literal2)
            Dim textBox1 As WebControls.TextBox = BuildEditTextBox1()
            parser.AddParsedSubObject(textBox1)
            Dim literal3 As LiteralControl = BuildEditLiteral3()
            parser.AddParsedSubObject(literal3)
            Dim label2 As WebControls.Label = BuildEditLabel2()
            parser.AddParsedSubObject(label2)
            Dim literal4 As LiteralControl = BuildEditLiteral4()
            parser.AddParsedSubObject(literal4)
            Dim textBox2 As WebControls.TextBox = BuildEditTextBox2()
            parser.AddParsedSubObject(textBox2)
            Dim literal5 As LiteralControl = BuildEditLiteral5()
            parser.AddParsedSubObject(literal5)
            Dim label3 As WebControls.Label = BuildEditLabel3()
            parser.AddParsedSubObject(label3)
            Dim literal6 As LiteralControl = BuildEditLiteral6()
            parser.AddParsedSubObject(literal6)
            Dim textBox3 As WebControls.TextBox = BuildEditTextBox3()
            parser.AddParsedSubObject(textBox3)
            Dim literal7 As LiteralControl = BuildEditLiteral7()
            parser.AddParsedSubObject(literal7)
            Dim label4 As WebControls.Label = BuildEditLabel4()
            parser.AddParsedSubObject(label4)
            Dim literal8 As LiteralControl = BuildEditLiteral8()
            parser.AddParsedSubObject(literal8)
            Dim textBox4 As WebControls.TextBox = BuildEditTextBox4()
            parser.AddParsedSubObject(textBox4)
            Dim literal9 As LiteralControl = BuildEditLiteral9()
            parser.AddParsedSubObject(literal9)
            Dim label5 As WebControls.Label = BuildEditLabel5()
            parser.AddParsedSubObject(label5)
            Dim literal10 As LiteralControl = BuildEditLiteral10()
            parser.AddParsedSubObject(literal10)
            Dim datePicker As RadDateTimePicker = BuildEditDatePicker()
            parser.AddParsedSubObject(datePicker)
            Dim literal11 As LiteralControl = BuildEditLiteral11()
            parser.AddParsedSubObject(literal11)
            Dim button1 As WebControls.ImageButton = BuildEditButton1()
            parser.AddParsedSubObject(button1)
            Dim literal12 As LiteralControl = BuildEditLiteral12()
            parser.AddParsedSubObject(literal12)
            Dim button2 As WebControls.ImageButton = BuildEditButton2()
            parser.AddParsedSubObject(button2)
            Dim literal13 As LiteralControl = BuildEditLiteral13()
            parser.AddParsedSubObject(literal13)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildEditFormSettings(ByVal settings As GridEditFormSettings)
            ' No value-extraction method is passed to the template builder. Values typed into the
            ' edit form have to be read from the template's controls by the handlers.
            settings.FormTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildEditFormTemplate), Nothing)
            ' This form type makes the grid use FormTemplate. Without it the grid builds its own
            ' edit form from the columns and ignores the template.
            settings.EditFormType = GridEditFormType.Template
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildColumn1() As GridHyperLinkColumn
            Dim c As GridHyperLinkColumn = New GridHyperLinkColumn()
            c.UniqueName = ""
            c.HeaderText = ""
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn2() As GridBoundColumn
            Dim c As GridBoundColumn = New GridBoundColumn()
            c.HeaderText = ""
            c.DataField = ""
            ' Setting Decimal as the data type lets the grid treat the values as numbers when
            ' sorting and formatting. The same holds for the four decimal columns after it.
            c.DataType = GetType(Decimal)
            c.DataFormatString = ""
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn3() As GridBoundColumn
            Dim c As GridBoundColumn = New GridBoundColumn()
            c.HeaderText = ""
            c.DataField = ""
            c.DataType = GetType(Decimal)
            c.DataFormatString = ""
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn4() As GridBoundColumn
            Dim c As GridBoundColumn = New GridBoundColumn()
            c.HeaderText = ""
            c.DataField = ""
            c.DataType = GetType(Decimal)
            c.DataFormatString = ""
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn5() As GridBoundColumn
            Dim c As GridBoundColumn = New GridBoundColumn()
            c.HeaderText = ""
            c.DataField = ""
            c.DataType = GetType(Decimal)
            c.DataFormatString = ""
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn6() As GridBoundColumn
            Dim c As GridBoundColumn = New GridBoundColumn()
            c.HeaderText = ""
            c.DataField = ""
            c.DataType = GetType(Decimal)
            c.DataFormatString = ""
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn7() As GridBoundColumn
            Dim c As GridBoundColumn = New GridBoundColumn()
            c.HeaderText = ""
            c.DataField = ""
            c.DataType = GetType(Decimal)
            c.DataFormatString = ""
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn8() As GridBoundColumn
            Dim c As GridBoundColumn = New GridBoundColumn()
            c.HeaderText = ""
            c.DataField = ""
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumn9() As GridBoundColumn
            Dim c As GridBoundColumn = New GridBoundColumn()
            c.HeaderText = ""
            c.DataField = ""
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildColumns(ByVal columns As GridColumnCollection)
            ' Columns appear in the order they are added here.
            Dim column1 As GridHyperLinkColumn = BuildColumn1()
            columns.Add(column1)
            Dim column2 As GridBoundColumn = BuildColumn2()
            columns.Add(column2)
            Dim column3 As GridBoundColumn = BuildColumn3()
            columns.Add(column3)
            Dim column4 As GridBoundColumn = BuildColumn4()
            columns.Add(column4)
            Dim column5 As GridBoundColumn = BuildColumn5()
            columns.Add(column5)
            Dim column6 As GridBoundColumn = BuildColumn6()
            columns.Add(column6)
            Dim column7 As GridBoundColumn = BuildColumn7()
            columns.Add(column7)
            Dim column8 As GridBoundColumn = BuildColumn8()
            columns.Add(column8)
            Dim column9 As GridBoundColumn = BuildColumn9()
            columns.Add(column9)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildMasterTableView(ByVal tableView As GridTableView)
            ' CommandItemDisplay is TopAndBottom, so this template is instantiated twice per bind.
            ' Each copy gets its own link and its own DataBinding call.
            tableView.CommandItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildCommandItemTemplate))
            ' In EditForms mode the edit or insert form is rendered as a separate block under the
            ' row, not inside the row's cells.
            tableView.EditMode = GridEditMode.EditForms
            tableView.CommandItemDisplay = GridCommandItemDisplay.TopAndBottom
            Me.BuildEditFormSettings(tableView.EditFormSettings)
            Me.BuildColumns(tableView.Columns)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildGrid() As RadGrid
            Dim c As RadGrid = New RadGrid()
            ' Grid is set before the master table view is built. The command link's DataBinding
            ' handler reads Grid.MasterTableView on every bind.
            Grid = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            ' Only the nine declared columns are shown. Fields in the data source that no column
            ' names never appear.
            c.AutoGenerateColumns = False
            Me.BuildMasterTableView(c.MasterTableView)
            AddHandler c.ItemDataBound, AddressOf Grid_ItemDataBound
            ' The grid raises NeedDataSource each time it must rebind: first load, paging, sorting
            ' and after commands. Data has to be supplied from that handler for every one of those
            ' cases.
            AddHandler c.NeedDataSource, AddressOf Grid_NeedDataSource
            AddHandler c.UpdateCommand, AddressOf Grid_UpdateCommand
            AddHandler c.ItemCommand, AddressOf Grid_ItemCommand
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 2088
            parameters(3) = 5368
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormLiteral7() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 7456
            parameters(3) = 40
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildForm() As HtmlControls.HtmlForm
            Dim c As HtmlControls.HtmlForm = New HtmlControls.HtmlForm()
            form1 = c
            c.ID = ""
            Dim literal1 As LiteralControl = BuildFormLiteral1()
            Dim parser As IParserAccessor = CType(c, IParserAccessor)
            parser.AddParsedSubObject(literal1)
            ' The script manager is added to the form ahead of the AJAX manager, loading panel,
            ' menu and grid. ASP.NET AJAX controls need a script manager in the tree above them,
            ' and moving it after them breaks partial postbacks.
            Dim scriptManager As RadScriptManager = BuildScriptManager()
            parser.AddParsedSubObject(scriptManager)
            Dim literal2 As LiteralControl = BuildFormLiteral2()
            parser.AddParsedSubObject(literal2)
            Dim formDecorator As RadFormDecorator = BuildFormDecorator()
            parser.AddParsedSubObject(formDecorator)
            Dim literal3 As LiteralControl = BuildFormLiteral3()
            parser.AddParsedSubObject(literal3)
            Dim ajaxManager As RadAjaxManager = BuildAjaxManager()
            parser.AddParsedSubObject(ajaxManager)
            Dim literal4 As LiteralControl = BuildFormLiteral4()
            parser.AddParsedSubObject(literal4)
            Dim loadingPanel As RadAjaxLoadingPanel = BuildLoadingPanel()
            parser.AddParsedSubObject(loadingPanel)
            Dim literal5 As LiteralControl = BuildFormLiteral5()
            parser.AddParsedSubObject(literal5)
            Dim menu As RadMenu = BuildMenu()
            parser.AddParsedSubObject(menu)
            Dim literal6 As LiteralControl = BuildFormLiteral6()
            parser.AddParsedSubObject(literal6)
            Dim dataGrid As RadGrid = BuildGrid()
            parser.AddParsedSubObject(dataGrid)
            Dim literal7 As LiteralControl = BuildFormLiteral7()
            parser.AddParsedSubObject(literal7)
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 509
            parameters(3) = 6994
            parameters(4) = False
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildPageEndLiteral() As LiteralControl
            Dim c As LiteralControl = New LiteralControl("")
            Dim parameters(4) As Object
            parameters(0) = c
            parameters(2) = 7503
            parameters(3) = 20
            parameters(4) = True
            Me.__PageInspector_SetTraceData(parameters)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal page As servicebankedit_aspx)
            page.EnableEventValidation = False
            ' Culture is set before any control is built. That way the TimeSpan.Parse calls in
            ' BuildTimeView and the decimal format strings on the grid columns follow the page's
            ' culture rather than the thread default.
            InitializeCulture()
            Dim startLiteral As LiteralControl = Me.BuildPageStartLiteral()
            Dim parser As IParserAccessor = CType(page, IParserAccessor)
            parser.AddParsedSubObject(startLiteral)
            Dim head As HtmlControls.HtmlHead = BuildHead()
            parser.AddParsedSubObject(head)
            Dim headEndLiteral As LiteralControl = BuildHeadEndLiteral()
            parser.AddParsedSubObject(headEndLiteral)
            ' All interactive controls sit in this one form, since postbacks only carry fields
            ' from inside it.
            Dim form As HtmlControls.HtmlForm = BuildForm()
            parser.AddParsedSubObject(form)
            Dim endLiteral As LiteralControl = BuildPageEndLiteral()
            parser.AddParsedSubObject(endLiteral)
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialization has to run first. Then the string resource pointer is set,
            ' the tree is built, and the file dependencies are registered last.
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.BuildControlTree(Me)
            ' The wrapped dependencies list the files whose change makes ASP.NET rebuild this page
            ' type.
            AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' This constant is the page type's hash. View state posted back to the page is checked
            ' against it, so a changed value makes view state rendered under the old value fail to
            ' load on its next postback.
            Return -1392126642
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Handling is passed to the base page, which runs the full page life cycle.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
