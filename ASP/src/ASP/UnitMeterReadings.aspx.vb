' Builds the page's control tree in code: a head with a title, then a form holding a script
' manager, a form decorator, an Ajax manager, a loading panel, a two-item menu and a RadGrid with
' a command bar, six columns and a templated edit form. FrameworkInitialize is the entry point: it
' calls BuildControlTree, which calls each Build method in document order and adds each result
' through AddParsedSubObject, so call order is render order. Build methods that create named
' controls also store them in the inherited fields (rsm, rfd, ram, ajload, mnu, print, mnuRefresh,
' Grid, form1), so the base class's handlers can reach them. Controls refer to each other by ID
' strings, so the IDs "Grid" and "ajload" must match the Ajax setting.
Imports GARRATO.GarroNex.BLL
Imports Unit = System.Web.UI.WebControls.Unit
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP

    ''' <summary>
    ''' The page class that serves the request. It inherits its fields and event handlers from
    ''' UnitMeterReadings and adds only the construction of the control tree. Because it implements
    ''' IHttpHandler, the runtime can pass the request straight to ProcessRequest.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class unitmeterreadings_aspx
        Inherits UnitMeterReadings
        Implements System.Web.IHttpHandler

        ''' <summary>
        ''' Shared across all instances in the application domain. It is set after the first
        ''' construction builds the dependency list, so later constructions skip that setup.
        ''' </summary>
        Private Shared __initialized As Boolean

        ''' <summary>
        ''' Holds the wrapped dependency list from GetWrappedFileDependencies. It is built once and
        ''' then attached to every instance in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' Sets the virtual path on each instance. Only on the first construction does it build the
        ''' two-entry dependency array (page path first, then code file path) into the shared field.
        ''' FrameworkInitialize reads that field later, so this constructor must run first.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "PAGE_VIRTUAL_PATH"
            If Not unitmeterreadings_aspx.__initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "PAGE_VIRTUAL_PATH"
                dependencies(1) = "CODE_FILE_VIRTUAL_PATH"
                unitmeterreadings_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                unitmeterreadings_aspx.__initialized = True
            End If
            ' Sets the request's execution limit (ScriptTimeout, counted in seconds) on every
            ' instance, before the page life cycle begins.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Holds the static markup emitted ahead of the head element; BuildControlTree adds it
        ''' first.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildHeaderLiteral() As LiteralControl
            Dim ctrl As New LiteralControl("PAGE_HEADER_MARKUP")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTitleLiteral() As LiteralControl
            Dim ctrl As New LiteralControl("PAGE_TITLE")
            Return ctrl
        End Function

        ''' <summary>
        ''' Wraps the title literal in an HtmlTitle. Adding the literal as a parsed child makes it
        ''' the title text.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlTitle() As HtmlTitle
            Dim ctrl As New HtmlTitle()
            Dim titleText As LiteralControl = BuildTitleLiteral()
            Dim parser As IParserAccessor = CType(ctrl, IParserAccessor)
            parser.AddParsedSubObject(titleText)
            Return ctrl
        End Function

        ''' <summary>
        ''' Creates the head element with the title as its only child. The page gets a Header this
        ''' way, which themes and style sheets need in order to attach to it.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlHead() As HtmlHead
            Dim ctrl As New HtmlHead("HEAD_TAG")
            Dim title As HtmlTitle = BuildControlTitle()
            Dim parser As IParserAccessor = CType(ctrl, IParserAccessor)
            parser.AddParsedSubObject(title)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildBodyLiteral() As LiteralControl
            Dim ctrl As New LiteralControl("BODY_START_MARKUP")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildFormLiteral1() As LiteralControl
            Dim ctrl As New LiteralControl("FORM_SPACING_MARKUP")
            Return ctrl
        End Function

        ''' <summary>
        ''' Creates the script manager that the Telerik Ajax, menu and grid controls rely on. The
        ''' form adds it before those controls, so it comes earlier in the tree.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlRsm() As RadScriptManager
            Dim ctrl As New RadScriptManager()
            Me.rsm = ctrl
            ctrl.ID = "rsm"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildFormLiteral2() As LiteralControl
            Dim ctrl As New LiteralControl("FORM_SPACING_MARKUP")
            Return ctrl
        End Function

        ''' <summary>
        ''' ApplyStyleSheetSkin runs before the ID and the other properties are set, so values
        ''' assigned afterwards take precedence over the theme's stylesheet skin. Every themed
        ''' control below follows the same order.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlRfd() As RadFormDecorator
            Dim ctrl As New RadFormDecorator()
            Me.rfd = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "rfd"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildFormLiteral3() As LiteralControl
            Dim ctrl As New LiteralControl("FORM_SPACING_MARKUP")
            Return ctrl
        End Function

        ''' <summary>
        ''' ControlID must equal the grid's ID, and LoadingPanelID must equal the loading panel's
        ''' ID; both are set elsewhere in this class. If either is renamed on only one side, the
        ''' Ajax update can no longer find its target.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildUpdatedControl() As AjaxUpdatedControl
            Dim ctrl As New AjaxUpdatedControl()
            ctrl.ControlID = "Grid"
            ctrl.LoadingPanelID = "ajload"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildUpdatedControls(ByVal collection As AjaxUpdatedControlsCollection)
            Dim updated As AjaxUpdatedControl = BuildUpdatedControl()
            collection.Add(updated)
        End Sub

        ''' <summary>
        ''' Makes the grid both the trigger and the updated control. A postback raised inside the
        ''' grid therefore refreshes just the grid, with ajload shown while the request is in
        ''' flight.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildAjaxSetting() As AjaxSetting
            Dim setting As New AjaxSetting()
            setting.AjaxControlID = "Grid"
            Me.BuildUpdatedControls(setting.UpdatedControls)
            Return setting
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildAjaxSettings(ByVal collection As AjaxSettingsCollection)
            Dim setting As AjaxSetting = BuildAjaxSetting()
            collection.Add(setting)
        End Sub

        ''' <summary>
        ''' Creates the Ajax manager and gives it the single setting built above. That setting names
        ''' controls by ID, which resolve because the grid and the loading panel are placed in the
        ''' same form.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlRam() As RadAjaxManager
            Dim ctrl As New RadAjaxManager()
            Me.ram = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ram"
            Me.BuildAjaxSettings(ctrl.AjaxSettings)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildFormLiteral4() As LiteralControl
            Dim ctrl As New LiteralControl("FORM_SPACING_MARKUP")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLoadingPanelLiteral() As LiteralControl
            Dim ctrl As New LiteralControl("LOADING_PANEL_MARKUP")
            Return ctrl
        End Function

        ''' <summary>
        ''' Creates the loading panel that the Ajax setting refers to by the ID ajload. It is fixed
        ''' at 75 by 75 pixels, and a literal supplies its content.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlAjload() As RadAjaxLoadingPanel
            Dim ctrl As New RadAjaxLoadingPanel()
            Me.ajload = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ajload"
            ctrl.Height = New Unit(75.0R, UnitType.Pixel)
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            Dim content As LiteralControl = BuildLoadingPanelLiteral()
            Dim parser As IParserAccessor = CType(ctrl, IParserAccessor)
            parser.AddParsedSubObject(content)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildMenuLiteral() As LiteralControl
            Dim ctrl As New LiteralControl("MENU_START_MARKUP")
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the print menu item. Its Value, ImageUrl and ToolTip set it apart from the
        ''' refresh item. The custom attribute is stored by name through IAttributeAccessor.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlPrint() As RadMenuItem
            Dim ctrl As New RadMenuItem()
            Me.print = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            CType(ctrl, IAttributeAccessor).SetAttribute("MENU_ITEM_ATTRIBUTE", "PRINT_ATTRIBUTE_VALUE")
            ctrl.Value = "PRINT_VALUE"
            ctrl.ImageUrl = "PRINT_IMAGE_URL"
            ctrl.ToolTip = "PRINT_TOOLTIP"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the refresh item, set up the same way as the print item but with its own Value,
        ''' image and tooltip.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlMnuRefresh() As RadMenuItem
            Dim ctrl As New RadMenuItem()
            Me.mnuRefresh = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            CType(ctrl, IAttributeAccessor).SetAttribute("MENU_ITEM_ATTRIBUTE", "REFRESH_ATTRIBUTE_VALUE")
            ctrl.ImageUrl = "REFRESH_IMAGE_URL"
            ctrl.Value = "REFRESH_VALUE"
            ctrl.ToolTip = "REFRESH_TOOLTIP"
            Return ctrl
        End Function

        ''' <summary>
        ''' The order in which items are added here is the order they appear in the menu: print
        ''' first, then refresh.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildMenuItems(ByVal items As RadMenuItemCollection)
            Dim printItem As RadMenuItem = BuildControlPrint()
            items.Add(printItem)
            Dim refreshItem As RadMenuItem = BuildControlMnuRefresh()
            items.Add(refreshItem)
        End Sub

        ''' <summary>
        ''' Stores the menu in mnu and adds both items. A click on either item raises ItemClick,
        ''' which the inherited mnu_ItemClick handles.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlMnu() As RadMenu
            Dim ctrl As New RadMenu()
            Me.mnu = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "mnu"
            Me.BuildMenuItems(ctrl.Items)
            AddHandler ctrl.ItemClick, AddressOf Me.mnu_ItemClick
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildGridLiteral() As LiteralControl
            Dim ctrl As New LiteralControl("GRID_START_MARKUP")
            Return ctrl
        End Function

        ''' <summary>
        ''' Controls built for templates get TemplateControl set to the page. As a result, anything
        ''' created inside a grid item still resolves URLs and binding against this page.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildCommandItemLiteral1() As LiteralControl
            Dim ctrl As New LiteralControl("COMMAND_ITEM_START_MARKUP")
            ctrl.TemplateControl = Me
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLinkButtonLiteral() As LiteralControl
            Dim ctrl As New LiteralControl("LINK_BUTTON_TEXT")
            Return ctrl
        End Function

        ''' <summary>
        ''' A command-bar link button whose CommandName bubbles to the grid as an item command. Its
        ''' DataBinding handler decides whether it is visible each time the command item is bound.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildCommandItemLinkButton() As LinkButton
            Dim ctrl As New LinkButton()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "COMMAND_LINK_BUTTON_ID"
            ctrl.CommandName = "COMMAND_LINK_BUTTON_COMMAND"
            Dim content As LiteralControl = BuildLinkButtonLiteral()
            Dim parser As IParserAccessor = CType(ctrl, IParserAccessor)
            parser.AddParsedSubObject(content)
            AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control22
            Return ctrl
        End Function

        ''' <summary>
        ''' Hides the link button while the master table shows an insert form, and shows it
        ''' otherwise. The command bar appears at both top and bottom, so this runs once for each
        ''' copy and both copies follow IsItemInserted together. Visibility changes only when the
        ''' command item is bound again.
        ''' </summary>
        Public Sub __DataBinding__control22(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim target As LinkButton = CType(sender, LinkButton)
            Dim container As GridItem = CType(target.BindingContainer, GridItem)
            target.Visible = Not Grid.MasterTableView.IsItemInserted
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildCommandItemLiteral2() As LiteralControl
            Dim ctrl As New LiteralControl("COMMAND_ITEM_END_MARKUP")
            ctrl.TemplateControl = Me
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the command bar content: start markup, then the link button, then end markup. The
        ''' grid calls this once for each command item it creates, so every call must build new
        ''' control instances.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildCommandItemTemplate(ByVal container As Control)
            Dim startText As LiteralControl = BuildCommandItemLiteral1()
            Dim parser As IParserAccessor = CType(container, IParserAccessor)
            parser.AddParsedSubObject(startText)
            Dim linkButton As LinkButton = BuildCommandItemLinkButton()
            parser.AddParsedSubObject(linkButton)
            Dim endText As LiteralControl = BuildCommandItemLiteral2()
            parser.AddParsedSubObject(endText)
        End Sub

        ''' <summary>
        ''' Only UniqueName and HeaderText are set on this hyperlink column. UniqueName is the key
        ''' for finding this column and its cells by name.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLinkColumn() As GridHyperLinkColumn
            Dim column As New GridHyperLinkColumn()
            column.UniqueName = "LINK_COLUMN"
            column.HeaderText = "LINK_COLUMN"
            Return column
        End Function

        ''' <summary>
        ''' Each bound column shows the row field named in DataField and uses the same text as its
        ''' header. The remaining four columns follow the same pattern.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildBoundColumn1() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.HeaderText = "COLUMN_1"
            column.DataField = "COLUMN_1"
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildBoundColumn2() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.HeaderText = "COLUMN_2"
            column.DataField = "COLUMN_2"
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildBoundColumn3() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.HeaderText = "COLUMN_3"
            column.DataField = "COLUMN_3"
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildBoundColumn4() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.HeaderText = "COLUMN_4"
            column.DataField = "COLUMN_4"
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildBoundColumn5() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.HeaderText = "COLUMN_5"
            column.DataField = "COLUMN_5"
            Return column
        End Function

        ''' <summary>
        ''' The grid shows columns in the order they are added here: the link column first, then the
        ''' five bound columns. AutoGenerateColumns is False, so no further columns come from the
        ''' data source.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildColumns(ByVal columns As GridColumnCollection)
            Dim linkColumn As GridHyperLinkColumn = BuildLinkColumn()
            columns.Add(linkColumn)
            Dim column1 As GridBoundColumn = BuildBoundColumn1()
            columns.Add(column1)
            Dim column2 As GridBoundColumn = BuildBoundColumn2()
            columns.Add(column2)
            Dim column3 As GridBoundColumn = BuildBoundColumn3()
            columns.Add(column3)
            Dim column4 As GridBoundColumn = BuildBoundColumn4()
            columns.Add(column4)
            Dim column5 As GridBoundColumn = BuildBoundColumn5()
            columns.Add(column5)
        End Sub

        ''' <summary>
        ''' The literals between the edit form's inputs carry its layout markup. Each one points
        ''' TemplateControl at the page, like every control in this template.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormLiteral1() As LiteralControl
            Dim ctrl As New LiteralControl("EDIT_FORM_START_MARKUP")
            ctrl.TemplateControl = Me
            Return ctrl
        End Function

        ''' <summary>
        ''' Labels fill the full width of their cell, and each one comes before the input it names.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormLabel1() As Label
            Dim ctrl As New Label()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "LABEL_1_ID"
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.Text = "LABEL_1_TEXT"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormLiteral2() As LiteralControl
            Dim ctrl As New LiteralControl("FIELD_SEPARATOR_MARKUP")
            ctrl.TemplateControl = Me
            Return ctrl
        End Function

        ''' <summary>
        ''' A multi-line box, five rows high and half the width. View state is off, so its text is
        ''' not restored from view state on postback; it holds only what the posted form or the next
        ''' binding supplies.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormTextBox1() As TextBox
            Dim ctrl As New TextBox()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "TEXTBOX_1_ID"
            ctrl.Width = New Unit(50.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            ctrl.Rows = 5
            ctrl.TextMode = TextBoxMode.MultiLine
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormLiteral3() As LiteralControl
            Dim ctrl As New LiteralControl("ROW_SEPARATOR_MARKUP")
            ctrl.TemplateControl = Me
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormLabel2() As Label
            Dim ctrl As New Label()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "LABEL_2_ID"
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.Text = "LABEL_2_TEXT"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormLiteral4() As LiteralControl
            Dim ctrl As New LiteralControl("FIELD_SEPARATOR_MARKUP")
            ctrl.TemplateControl = Me
            Return ctrl
        End Function

        ''' <summary>
        ''' A single-line box, also without view state. No width is set here, so the skin or the
        ''' markup decides its width.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormTextBox2() As TextBox
            Dim ctrl As New TextBox()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.EnableViewState = False
            ctrl.ID = "TEXTBOX_2_ID"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormLiteral5() As LiteralControl
            Dim ctrl As New LiteralControl("ROW_SEPARATOR_MARKUP")
            ctrl.TemplateControl = Me
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormLabel3() As Label
            Dim ctrl As New Label()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "LABEL_3_ID"
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.Text = "LABEL_3_TEXT"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormLiteral6() As LiteralControl
            Dim ctrl As New LiteralControl("FIELD_SEPARATOR_MARKUP")
            ctrl.TemplateControl = Me
            Return ctrl
        End Function

        ''' <summary>
        ''' Configures the picker's time popup: no header, and four columns of times running from
        ''' StartTime to EndTime in steps of Interval. TimeSpan.Parse throws FormatException on text
        ''' it cannot read. This method runs whenever the edit form is instantiated, so such an
        ''' error would break opening the form.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTimeView(ByVal timeView As RadTimeView)
            timeView.ID = "TIME_VIEW_ID"
            timeView.ShowHeader = False
            timeView.StartTime = System.TimeSpan.Parse("TIME_VIEW_START_TIME")
            timeView.Interval = System.TimeSpan.Parse("TIME_VIEW_INTERVAL")
            timeView.EndTime = System.TimeSpan.Parse("TIME_VIEW_END_TIME")
            timeView.Columns = 4
        End Sub

        ''' <summary>
        ''' Sets up the time view through the picker's own TimeView before the picker is added to
        ''' the template.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormDateTimePicker() As RadDateTimePicker
            Dim ctrl As New RadDateTimePicker()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "DATE_TIME_PICKER_ID"
            Me.BuildTimeView(ctrl.TimeView)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormLiteral7() As LiteralControl
            Dim ctrl As New LiteralControl("BUTTONS_START_MARKUP")
            ctrl.TemplateControl = Me
            Return ctrl
        End Function

        ''' <summary>
        ''' Both image buttons skip validation, so a click posts back even when validators fail.
        ''' Their CommandName bubbles to the grid's ItemCommand, and the grid also raises
        ''' UpdateCommand when the name is its update command.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormImageButton1() As ImageButton
            Dim ctrl As New ImageButton()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "IMAGE_BUTTON_1_ID"
            ctrl.CausesValidation = False
            ctrl.CommandName = "IMAGE_BUTTON_1_COMMAND"
            ctrl.ImageUrl = "IMAGE_BUTTON_1_IMAGE_URL"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormLiteral8() As LiteralControl
            Dim ctrl As New LiteralControl("BUTTON_SEPARATOR_MARKUP")
            ctrl.TemplateControl = Me
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormImageButton2() As ImageButton
            Dim ctrl As New ImageButton()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "IMAGE_BUTTON_2_ID"
            ctrl.CausesValidation = False
            ctrl.CommandName = "IMAGE_BUTTON_2_COMMAND"
            ctrl.ImageUrl = "IMAGE_BUTTON_2_IMAGE_URL"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEditFormLiteral9() As LiteralControl
            Dim ctrl As New LiteralControl("EDIT_FORM_END_MARKUP")
            ctrl.TemplateControl = Me
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the edit form in a fixed order: three label-and-input pairs (multi-line text,
        ''' single-line text, date-time picker), then two image buttons, with literals in between.
        ''' The grid builds it inside each item opened for editing or inserting, and each such item
        ''' is a separate naming container, so repeated IDs do not clash.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEditFormTemplate(ByVal container As Control)
            Dim literal1 As LiteralControl = BuildEditFormLiteral1()
            Dim parser As IParserAccessor = CType(container, IParserAccessor)
            parser.AddParsedSubObject(literal1)
            Dim label1 As Label = BuildEditFormLabel1()
            parser.AddParsedSubObject(label1)
            Dim literal2 As LiteralControl = BuildEditFormLiteral2()
            parser.AddParsedSubObject(literal2)
            Dim textBox1 As TextBox = BuildEditFormTextBox1()
            parser.AddParsedSubObject(textBox1)
            Dim literal3 As LiteralControl = BuildEditFormLiteral3()
            parser.AddParsedSubObject(literal3)
            Dim label2 As Label = BuildEditFormLabel2()
            parser.AddParsedSubObject(label2)
            Dim literal4 As LiteralControl = BuildEditFormLiteral4()
            parser.AddParsedSubObject(literal4)
            Dim textBox2 As TextBox = BuildEditFormTextBox2()
            parser.AddParsedSubObject(textBox2)
            Dim literal5 As LiteralControl = BuildEditFormLiteral5()
            parser.AddParsedSubObject(literal5)
            Dim label3 As Label = BuildEditFormLabel3()
            parser.AddParsedSubObject(label3)
            Dim literal6 As LiteralControl = BuildEditFormLiteral6()
            parser.AddParsedSubObject(literal6)
            Dim picker As RadDateTimePicker = BuildEditFormDateTimePicker()
            parser.AddParsedSubObject(picker)
            Dim literal7 As LiteralControl = BuildEditFormLiteral7()
            parser.AddParsedSubObject(literal7)
            Dim imageButton1 As ImageButton = BuildEditFormImageButton1()
            parser.AddParsedSubObject(imageButton1)
            Dim literal8 As LiteralControl = BuildEditFormLiteral8()
            parser.AddParsedSubObject(literal8)
            Dim imageButton2 As ImageButton = BuildEditFormImageButton2()
            parser.AddParsedSubObject(imageButton2)
            Dim literal9 As LiteralControl = BuildEditFormLiteral9()
            parser.AddParsedSubObject(literal9)
        End Sub

        ''' <summary>
        ''' Gives the edit column of the edit form settings a UniqueName so the grid can look it up
        ''' by name.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEditColumn(ByVal column As GridEditCommandColumn)
            column.UniqueName = "EDIT_COLUMN_UNIQUE_NAME"
        End Sub

        ''' <summary>
        ''' The template is bindable, but Nothing is passed as the extraction method, so the grid
        ''' extracts no values from the form automatically. Update handling has to read the controls
        ''' from the edited item itself. EditFormType Template makes the grid use this template
        ''' instead of generating its own fields.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEditFormSettings(ByVal settings As GridEditFormSettings)
            settings.FormTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.BuildEditFormTemplate), Nothing)
            settings.EditFormType = GridEditFormType.Template
            Me.BuildEditColumn(settings.EditColumn)
        End Sub

        ''' <summary>
        ''' The command bar is shown both above and below the table, and rows are edited in edit
        ''' forms rather than inline. Columns are added before the edit form settings.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildMasterTableView(ByVal tableView As GridTableView)
            tableView.CommandItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.BuildCommandItemTemplate))
            tableView.EditMode = GridEditMode.EditForms
            tableView.CommandItemDisplay = GridCommandItemDisplay.TopAndBottom
            Me.BuildColumns(tableView.Columns)
            Me.BuildEditFormSettings(tableView.EditFormSettings)
        End Sub

        ''' <summary>
        ''' Stores the grid in Grid, which the link button's binding handler reads. With view state
        ''' on, columns and edit state survive postbacks. NeedDataSource supplies rows whenever the
        ''' grid must bind, ItemDataBound runs for each bound item, and UpdateCommand and
        ''' ItemCommand handle posted commands; all of these are inherited handlers.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlGrid() As RadGrid
            Dim ctrl As New RadGrid()
            Me.Grid = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Grid"
            ctrl.EnableViewState = True
            ctrl.AutoGenerateColumns = False
            Me.BuildMasterTableView(ctrl.MasterTableView)
            AddHandler ctrl.ItemDataBound, AddressOf Me.Grid_ItemDataBound
            AddHandler ctrl.NeedDataSource, AddressOf Me.Grid_NeedDataSource
            AddHandler ctrl.UpdateCommand, AddressOf Me.Grid_UpdateCommand
            AddHandler ctrl.ItemCommand, AddressOf Me.Grid_ItemCommand
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildFormEndLiteral() As LiteralControl
            Dim ctrl As New LiteralControl("FORM_END_MARKUP")
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds the form's children in this order: script manager, decorator, Ajax manager, loading
        ''' panel, menu and grid, with markup literals between them. The grid and the menu must stay
        ''' inside this form for their postbacks to reach the page.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlForm1() As HtmlForm
            Dim ctrl As New HtmlForm()
            Me.form1 = ctrl
            ctrl.ID = "form1"
            Dim literal1 As LiteralControl = BuildFormLiteral1()
            Dim parser As IParserAccessor = CType(ctrl, IParserAccessor)
            parser.AddParsedSubObject(literal1)
            Dim scriptManager As RadScriptManager = BuildControlRsm()
            parser.AddParsedSubObject(scriptManager)
            Dim literal2 As LiteralControl = BuildFormLiteral2()
            parser.AddParsedSubObject(literal2)
            Dim formDecorator As RadFormDecorator = BuildControlRfd()
            parser.AddParsedSubObject(formDecorator)
            Dim literal3 As LiteralControl = BuildFormLiteral3()
            parser.AddParsedSubObject(literal3)
            Dim ajaxManager As RadAjaxManager = BuildControlRam()
            parser.AddParsedSubObject(ajaxManager)
            Dim literal4 As LiteralControl = BuildFormLiteral4()
            parser.AddParsedSubObject(literal4)
            Dim loadingPanel As RadAjaxLoadingPanel = BuildControlAjload()
            parser.AddParsedSubObject(loadingPanel)
            Dim menuLiteral As LiteralControl = BuildMenuLiteral()
            parser.AddParsedSubObject(menuLiteral)
            Dim menu As RadMenu = BuildControlMnu()
            parser.AddParsedSubObject(menu)
            Dim gridLiteral As LiteralControl = BuildGridLiteral()
            parser.AddParsedSubObject(gridLiteral)
            Dim radGrid As RadGrid = BuildControlGrid()
            parser.AddParsedSubObject(radGrid)
            Dim endLiteral As LiteralControl = BuildFormEndLiteral()
            parser.AddParsedSubObject(endLiteral)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildPageEndLiteral() As LiteralControl
            Dim ctrl As New LiteralControl("PAGE_END_MARKUP")
            Return ctrl
        End Function

        ''' <summary>
        ''' InitializeCulture runs before any control is built, so the culture is in place when the
        ''' controls below are created. The page then receives the header markup, head, body start,
        ''' form and closing markup, in render order.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal page As unitmeterreadings_aspx)
            page.EnableEventValidation = False
            Me.InitializeCulture()
            Dim headerLiteral As LiteralControl = Me.BuildHeaderLiteral()
            Dim parser As IParserAccessor = CType(page, IParserAccessor)
            parser.AddParsedSubObject(headerLiteral)
            Dim head As HtmlHead = BuildControlHead()
            parser.AddParsedSubObject(head)
            Dim bodyLiteral As LiteralControl = BuildBodyLiteral()
            parser.AddParsedSubObject(bodyLiteral)
            Dim form As HtmlForm = BuildControlForm1()
            parser.AddParsedSubObject(form)
            Dim endLiteral As LiteralControl = BuildPageEndLiteral()
            parser.AddParsedSubObject(endLiteral)
        End Sub

        ''' <summary>
        ''' Base initialization runs first, then the tree is built, then the shared dependencies are
        ''' attached. The last step relies on the constructor having filled the shared field.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.BuildControlTree(Me)
            Me.AddWrappedFileDependencies(unitmeterreadings_aspx.__fileDependencies)
        End Sub

        ''' <summary>
        ''' Returns a constant, so every instance reports the same type hash code to the page
        ''' framework.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 2126681371
        End Function

        ''' <summary>
        ''' Passes the request to the base Page, which runs the full life cycle, including
        ''' FrameworkInitialize and the handlers wired above.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
