' Builds two parts of the work order edit page in code: a preventive-maintenance settings panel,
' and the pieces of the gridWorkorderItems Telerik grid (command bar template, icon columns, and
' template columns with view and edit layouts). Each leaf builder follows the same steps: create
' the control, attach it to the page through TemplateControl, apply the theme skin where it does
' so, set the ID and properties, pass it to SetPageInspectorTraceData, and return it. Composite
' builders add their children through IParserAccessor, and the order of those calls is the order
' of the rendered output. Grid templates are run again for each grid item, so every row gets fresh
' controls. The page fields pnlPM and gridWorkorderItems tie these builders to the rest of the
' page.
Imports GARRATO.GarroNex.BLL
Imports Unit = System.Web.UI.WebControls.Unit
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Namespace ASP
Partial Public Class workorderedit_aspx
    Inherits WorkorderEdit

    ''' <summary>
    ''' Puts the panel's children in a fixed sequence: label, then editor, then unit combo for the
    ''' generate and threshold spans, then day of week, the next-service and stop-generating date
    ''' pickers, and a status link button with its combo. Literal controls go between them as
    ''' surrounding markup. Swapping two AddParsedSubObject calls swaps their place in the HTML.
    ''' </summary>
    Private Function BuildControlPnlPM() As Panel
        Dim c As New Panel
        ' The page field is set before any child is built, so pnlPM refers to the same instance
        ' this method returns.
        pnlPM = c
        c.TemplateControl = Me
        ' The skin is applied before ID and Width are assigned, so the explicit values set below
        ' override any the skin supplies.
        c.ApplyStyleSheetSkin(Me)
        c.ID = Global.A.M.A(89998)
        ' A percentage unit makes the panel fill its container's width, whatever the container's
        ' pixel size.
        c.Width = New Unit(100.0R, UnitType.Percentage)
        Dim literal1 As LiteralControl = BuildLiteral14134()
        ' On a Panel, AddParsedSubObject appends to its Controls collection. The cast lets every
        ' child go in through the same path the markup parser uses.
        Dim parser As IParserAccessor = c
        parser.AddParsedSubObject(literal1)
        Dim checkBox1 As CheckBox = BuildControlckPMActive()
        parser.AddParsedSubObject(checkBox1)
        Dim literal2 As LiteralControl = BuildLiteral14380()
        parser.AddParsedSubObject(literal2)
        Dim label1 As Label = BuildControllblPMGenerateSpan()
        parser.AddParsedSubObject(label1)
        Dim literal3 As LiteralControl = BuildLiteral14628()
        parser.AddParsedSubObject(literal3)
        Dim textBox1 As TextBox = BuildControledPMGenerateSpan()
        parser.AddParsedSubObject(textBox1)
        Dim literal4 As LiteralControl = BuildLiteral14828()
        parser.AddParsedSubObject(literal4)
        Dim comboBox1 As RadComboBox = BuildControlcbPMGenerateSpanUnit()
        parser.AddParsedSubObject(comboBox1)
        Dim literal5 As LiteralControl = BuildLiteral15130()
        parser.AddParsedSubObject(literal5)
        Dim label2 As Label = BuildControllblPMThresholdSpan()
        parser.AddParsedSubObject(label2)
        Dim literal6 As LiteralControl = BuildLiteral15432()
        parser.AddParsedSubObject(literal6)
        Dim textBox2 As TextBox = BuildControledPMThresholdSpan()
        parser.AddParsedSubObject(textBox2)
        Dim literal7 As LiteralControl = BuildLiteral15633()
        parser.AddParsedSubObject(literal7)
        Dim comboBox2 As RadComboBox = BuildControlcbPMThresholdSpanUnit()
        parser.AddParsedSubObject(comboBox2)
        Dim literal8 As LiteralControl = BuildLiteral15936()
        parser.AddParsedSubObject(literal8)
        Dim label3 As Label = BuildControllblPMDayOfTheWeek()
        parser.AddParsedSubObject(label3)
        Dim literal9 As LiteralControl = BuildLiteral16290()
        parser.AddParsedSubObject(literal9)
        Dim comboBox3 As RadComboBox = BuildControlcbPMDayOfTheWeek()
        parser.AddParsedSubObject(comboBox3)
        Dim literal10 As LiteralControl = BuildLiteral16486()
        parser.AddParsedSubObject(literal10)
        Dim label4 As Label = BuildControllblPMNextServiceDate()
        parser.AddParsedSubObject(label4)
        Dim literal11 As LiteralControl = BuildLiteral16740()
        parser.AddParsedSubObject(literal11)
        Dim datePicker1 As RadDateTimePicker = BuildControldtPMNextServiceDate()
        parser.AddParsedSubObject(datePicker1)
        Dim literal12 As LiteralControl = BuildLiteral16944()
        parser.AddParsedSubObject(literal12)
        Dim label5 As Label = BuildControllblPMStopGeneratingDate()
        parser.AddParsedSubObject(label5)
        Dim literal13 As LiteralControl = BuildLiteral17204()
        parser.AddParsedSubObject(literal13)
        Dim datePicker2 As RadDateTimePicker = BuildControldtPMStopGeneratingDate()
        parser.AddParsedSubObject(datePicker2)
        Dim literal14 As LiteralControl = BuildLiteral17411()
        parser.AddParsedSubObject(literal14)
        Dim linkButton1 As LinkButton = BuildControlbtnPMWorkorderStatusID()
        parser.AddParsedSubObject(linkButton1)
        Dim literal15 As LiteralControl = BuildLiteral17681()
        parser.AddParsedSubObject(literal15)
        Dim comboBox4 As RadComboBox = BuildControlcbPMWorkorderStatusID()
        parser.AddParsedSubObject(comboBox4)
        Dim literal16 As LiteralControl = BuildLiteral17962()
        parser.AddParsedSubObject(literal16)
        ' Every builder in this file fills slots 0, 2, 3 and 4 of a five-element array and leaves
        ' slot 1 as Nothing. Slot 4 is False for server controls and True for literal controls.
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 14084
        traceData(3) = 3932
        traceData(4) = False
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' Builds a literal with page-level ownership; it goes through the same trace step as the
    ''' panel's children.
    ''' </summary>
    Private Function BuildPageLiteral1() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(90009))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 18016
        traceData(3) = 63
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    Private Function BuildPageLiteral2() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(37583))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 18108
        traceData(3) = 10
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' Changes the passed settings object in place and returns nothing, so the change takes effect
    ''' only because the object belongs to the grid.
    ''' </summary>
    Private Sub BuildGridResizing(ByVal resizing As GridResizing)
        resizing.AllowColumnResize = False
    End Sub

    ''' <summary>
    ''' Passes the grid's own Resizing sub-object on, so turning resizing off here applies to the
    ''' whole grid on the client.
    ''' </summary>
    Private Sub BuildGridClientSettings(ByVal settings As GridClientSettings)
        BuildGridResizing(settings.Resizing)
    End Sub

    ''' <summary>
    ''' Opening markup for the command bar. It pairs with BuildCommandItemLiteralClose, which wraps
    ''' the link button.
    ''' </summary>
    Private Function BuildCommandItemLiteralOpen() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(49081))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 18780
        traceData(3) = 22
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' This literal is never added to a panel. It is added inside the link button below and becomes
    ''' the button's content.
    ''' </summary>
    Private Function BuildCommandItemLinkButtonText() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(49126))
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 18938
        traceData(3) = 77
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' A button that raises the grid's command event. Its visibility is not fixed here; it is set
    ''' again at every data bind through the handler attached below.
    ''' </summary>
    Private Function BuildCommandItemLinkButton() As LinkButton
        Dim c As New LinkButton
        c.TemplateControl = Me
        c.ApplyStyleSheetSkin(Me)
        c.ID = Global.A.M.A(2108)
        ' Clicking the button makes the grid raise its ItemCommand event with this command name.
        c.CommandName = Global.A.M.A(38779)
        Dim text As LiteralControl = BuildCommandItemLinkButtonText()
        Dim parser As IParserAccessor = c
        ' A LinkButton treats a parsed literal as its content, so the literal's markup is what the
        ' button shows.
        parser.AddParsedSubObject(text)
        ' The handler runs each time the command item is data-bound, so visibility follows the
        ' grid's current insert state, not the state at creation.
        AddHandler c.DataBinding, AddressOf DataBindingCommandItemLinkButton
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 18802
        traceData(3) = 230
        traceData(4) = False
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' Public so it can be wired as an event handler. It reads only the grid's master table view,
    ''' not the row data, to decide visibility.
    ''' </summary>
    Public Sub DataBindingCommandItemLinkButton(ByVal sender As Object, ByVal e As EventArgs)
        Dim c As LinkButton = DirectCast(sender, LinkButton)
        Dim container As GridItem = DirectCast(c.BindingContainer, GridItem)
        ' For example, while a new-row insert form is open, IsItemInserted is True, Visible
        ' becomes False, and a second insert cannot be started from the command bar.
        c.Visible = Not gridWorkorderItems.MasterTableView.IsItemInserted
    End Sub

    Private Function BuildCommandItemLiteralClose() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(49282))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 19032
        traceData(3) = 18
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' The grid calls this through a template builder for its command item. The open literal,
    ''' button and close literal must stay in this order so the button sits inside the wrapping
    ''' markup.
    ''' </summary>
    Private Sub BuildCommandItemTemplate(ByVal container As Control)
        Dim literalOpen As LiteralControl = BuildCommandItemLiteralOpen()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(literalOpen)
        Dim linkButton1 As LinkButton = BuildCommandItemLinkButton()
        parser.AddParsedSubObject(linkButton1)
        Dim literalClose As LiteralControl = BuildCommandItemLiteralClose()
        parser.AddParsedSubObject(literalClose)
    End Sub

    ''' <summary>
    ''' Header and item cells both get 16 pixels, so the icon column stays narrow in every row.
    ''' </summary>
    Private Sub BuildButtonColumnHeaderStyle(ByVal style As TableItemStyle)
        style.Width = New Unit(16.0R, UnitType.Pixel)
    End Sub

    Private Sub BuildButtonColumnItemStyle(ByVal style As TableItemStyle)
        style.Width = New Unit(16.0R, UnitType.Pixel)
    End Sub

    ''' <summary>
    ''' An icon column. Reordering, resizing and sort icons are off, so it stays fixed at 16 pixels
    ''' and only carries its command.
    ''' </summary>
    Private Function BuildButtonColumn() As GridButtonColumn
        Dim c As New GridButtonColumn
        c.UniqueName = Global.A.M.A(8985)
        ' A click on a row's image raises the grid's ItemCommand with this name, for the row that
        ' was clicked.
        c.CommandName = Global.A.M.A(90136)
        c.ButtonType = GridButtonColumnType.ImageButton
        c.ImageUrl = Global.A.M.A(90149)
        c.Reorderable = False
        c.Resizable = False
        c.ShowSortIcon = False
        BuildButtonColumnHeaderStyle(c.HeaderStyle)
        BuildButtonColumnItemStyle(c.ItemStyle)
        Return c
    End Function

    Private Sub BuildEditColumnHeaderStyle(ByVal style As TableItemStyle)
        style.Width = New Unit(16.0R, UnitType.Pixel)
    End Sub

    ''' <summary>
    ''' The standard edit, update, cancel and insert column, shown as image buttons only.
    ''' </summary>
    Private Function BuildEditCommandColumn() As GridEditCommandColumn
        Dim c As New GridEditCommandColumn
        c.UniqueName = Global.A.M.A(8939)
        c.CancelImageUrl = Global.A.M.A(49319)
        ' With the text set to empty, only the image URLs decide what each button shows.
        c.CancelText = ""
        c.EditImageUrl = Global.A.M.A(49366)
        c.EditText = ""
        c.UpdateImageUrl = Global.A.M.A(49409)
        c.UpdateText = ""
        c.InsertText = ""
        ' Insert uses the same image key as update, so saving a new row and saving an edited row
        ' show the same icon.
        c.InsertImageUrl = Global.A.M.A(49409)
        c.ButtonType = GridButtonColumnType.ImageButton
        ' Only the header width is set. Item cells keep the grid's default width, unlike the
        ' button column above.
        BuildEditColumnHeaderStyle(c.HeaderStyle)
        Return c
    End Function

    ''' <summary>
    ''' Every template cell in this file opens with the literal from key 44096 and closes with key
    ''' 44157, so all columns share the same wrapping markup.
    ''' </summary>
    Private Function BuildColumn1ItemLiteralOpen() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44096))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 20111
        traceData(3) = 30
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' A read-only label for view mode. It is filled at data-bind time by whatever looks it up by
    ''' its ID.
    ''' </summary>
    Private Function BuildColumn1ItemLabel() As Label
        Dim c As New Label
        c.TemplateControl = Me
        c.ApplyStyleSheetSkin(Me)
        c.ID = Global.A.M.A(83588)
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 20141
        traceData(3) = 53
        traceData(4) = False
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    Private Function BuildColumn1ItemLiteralClose() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44157))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 20194
        traceData(3) = 26
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' Runs once per grid item in view mode and builds new controls each time. The label ID repeats
    ''' across rows but stays distinct because each grid item is its own naming container.
    ''' </summary>
    Private Sub BuildColumn1ItemTemplate(ByVal container As Control)
        Dim literalOpen As LiteralControl = BuildColumn1ItemLiteralOpen()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(literalOpen)
        Dim label1 As Label = BuildColumn1ItemLabel()
        parser.AddParsedSubObject(label1)
        Dim literalClose As LiteralControl = BuildColumn1ItemLiteralClose()
        parser.AddParsedSubObject(literalClose)
    End Sub

    Private Function BuildColumn1EditLiteralOpen() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44096))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 20279
        traceData(3) = 30
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' The editor for column 1 in edit and insert modes. With MarkFirstMatch on, typing highlights
    ''' the first list item whose text starts with the typed characters.
    ''' </summary>
    Private Function BuildColumn1EditComboBox() As RadComboBox
        Dim c As New RadComboBox
        c.TemplateControl = Me
        c.ApplyStyleSheetSkin(Me)
        c.ID = Global.A.M.A(83476)
        c.MarkFirstMatch = True
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 20309
        traceData(3) = 124
        traceData(4) = False
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    Private Function BuildColumn1EditLiteralClose() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44157))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 20433
        traceData(3) = 26
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' Same shape as the item template, but with a combo box in place of the label. A row switches
    ''' to this layout when it enters edit or insert mode.
    ''' </summary>
    Private Sub BuildColumn1EditTemplate(ByVal container As Control)
        Dim literalOpen As LiteralControl = BuildColumn1EditLiteralOpen()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(literalOpen)
        Dim comboBox1 As RadComboBox = BuildColumn1EditComboBox()
        parser.AddParsedSubObject(comboBox1)
        Dim literalClose As LiteralControl = BuildColumn1EditLiteralClose()
        parser.AddParsedSubObject(literalClose)
    End Sub

    ''' <summary>
    ''' Passing Nothing as the second argument gives the templates no extract-values delegate, so
    ''' edited values are not collected into the grid's new values automatically; they must be read
    ''' from the controls by ID.
    ''' </summary>
    Private Function BuildTemplateColumn1() As GridTemplateColumn
        Dim c As New GridTemplateColumn
        c.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildColumn1ItemTemplate), Nothing)
        c.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildColumn1EditTemplate), Nothing)
        c.UniqueName = Global.A.M.A(90196)
        ' UniqueName and HeaderText come from the same key, so the column's identifier and its
        ' visible header are the same string.
        c.HeaderText = Global.A.M.A(90196)
        Return c
    End Function

    ''' <summary>
    ''' DataField, UniqueName and HeaderText share one key. The grid reads that field from each
    ''' row's data item, shows it as text, and uses it as the column's identifier.
    ''' </summary>
    Private Function BuildBoundColumn() As GridBoundColumn
        Dim c As New GridBoundColumn
        c.DataField = Global.A.M.A(83573)
        c.UniqueName = Global.A.M.A(83573)
        c.HeaderText = Global.A.M.A(83573)
        Return c
    End Function

    Private Function BuildColumn2ItemLiteralOpen() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44096))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 20822
        traceData(3) = 30
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    Private Function BuildColumn2ItemLabel() As Label
        Dim c As New Label
        c.TemplateControl = Me
        c.ApplyStyleSheetSkin(Me)
        c.ID = Global.A.M.A(83742)
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 20852
        traceData(3) = 54
        traceData(4) = False
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    Private Function BuildColumn2ItemLiteralClose() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44157))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 20906
        traceData(3) = 26
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' The view layout for column 2 is a single label between the shared literals, like column 1.
    ''' </summary>
    Private Sub BuildColumn2ItemTemplate(ByVal container As Control)
        Dim literalOpen As LiteralControl = BuildColumn2ItemLiteralOpen()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(literalOpen)
        Dim label1 As Label = BuildColumn2ItemLabel()
        parser.AddParsedSubObject(label1)
        Dim literalClose As LiteralControl = BuildColumn2ItemLiteralClose()
        parser.AddParsedSubObject(literalClose)
    End Sub

    Private Function BuildColumn2EditLiteralOpen() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44096))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 20991
        traceData(3) = 30
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' The column 2 editor is a large multi-line text box for long text, not a picker.
    ''' </summary>
    Private Function BuildColumn2EditTextBox() As TextBox
        Dim c As New TextBox
        c.TemplateControl = Me
        c.ApplyStyleSheetSkin(Me)
        c.ID = Global.A.M.A(83554)
        ' With view state off, the box does not keep a server-set value across postbacks on its
        ' own. What the user typed still arrives through the posted form data.
        c.EnableViewState = False
        ' Columns and Rows become the cols and rows attributes of the textarea. The 100% width
        ' assigned below overrides the 140-character width when the page renders.
        c.Columns = 140
        c.Rows = 30
        c.TextMode = TextBoxMode.MultiLine
        c.Width = New Unit(100.0R, UnitType.Percentage)
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 21021
        traceData(3) = 172
        traceData(4) = False
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    Private Function BuildColumn2EditLiteralClose() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44157))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 21193
        traceData(3) = 26
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    Private Sub BuildColumn2EditTemplate(ByVal container As Control)
        Dim literalOpen As LiteralControl = BuildColumn2EditLiteralOpen()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(literalOpen)
        Dim textBox1 As TextBox = BuildColumn2EditTextBox()
        parser.AddParsedSubObject(textBox1)
        Dim literalClose As LiteralControl = BuildColumn2EditLiteralClose()
        parser.AddParsedSubObject(literalClose)
    End Sub

    ''' <summary>
    ''' HeaderText is assigned before UniqueName here, the reverse of columns 1 and 3. Both come
    ''' from the same key, so the order has no effect.
    ''' </summary>
    Private Function BuildTemplateColumn2() As GridTemplateColumn
        Dim c As New GridTemplateColumn
        c.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildColumn2ItemTemplate), Nothing)
        c.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildColumn2EditTemplate), Nothing)
        c.HeaderText = Global.A.M.A(90231)
        c.UniqueName = Global.A.M.A(90231)
        Return c
    End Function

    Private Function BuildColumn3ItemLiteralOpen() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44096))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 21419
        traceData(3) = 30
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' Column 3 repeats the pattern of column 1: a label in view mode and a combo box with
    ''' first-match marking in edit mode, each with its own ID.
    ''' </summary>
    Private Function BuildColumn3ItemLabel() As Label
        Dim c As New Label
        c.TemplateControl = Me
        c.ApplyStyleSheetSkin(Me)
        c.ID = Global.A.M.A(83607)
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 21449
        traceData(3) = 53
        traceData(4) = False
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    Private Function BuildColumn3ItemLiteralClose() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44157))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 21502
        traceData(3) = 26
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    Private Sub BuildColumn3ItemTemplate(ByVal container As Control)
        Dim literalOpen As LiteralControl = BuildColumn3ItemLiteralOpen()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(literalOpen)
        Dim label1 As Label = BuildColumn3ItemLabel()
        parser.AddParsedSubObject(label1)
        Dim literalClose As LiteralControl = BuildColumn3ItemLiteralClose()
        parser.AddParsedSubObject(literalClose)
    End Sub

    Private Function BuildColumn3EditLiteralOpen() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44096))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 21587
        traceData(3) = 30
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' The combo box for column 3 behaves like column 1's; only its ID and trace values differ.
    ''' </summary>
    Private Function BuildColumn3EditComboBox() As RadComboBox
        Dim c As New RadComboBox
        c.TemplateControl = Me
        c.ApplyStyleSheetSkin(Me)
        c.ID = Global.A.M.A(83493)
        c.MarkFirstMatch = True
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 21617
        traceData(3) = 124
        traceData(4) = False
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    Private Function BuildColumn3EditLiteralClose() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44157))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 21741
        traceData(3) = 26
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    Private Sub BuildColumn3EditTemplate(ByVal container As Control)
        Dim literalOpen As LiteralControl = BuildColumn3EditLiteralOpen()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(literalOpen)
        Dim comboBox1 As RadComboBox = BuildColumn3EditComboBox()
        parser.AddParsedSubObject(comboBox1)
        Dim literalClose As LiteralControl = BuildColumn3EditLiteralClose()
        parser.AddParsedSubObject(literalClose)
    End Sub

    ''' <summary>
    ''' Built the same way as columns 1 and 2: a compiled template for view mode, another for edit
    ''' mode, no extract delegate, and header and unique name from one key.
    ''' </summary>
    Private Function BuildTemplateColumn3() As GridTemplateColumn
        Dim c As New GridTemplateColumn
        c.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildColumn3ItemTemplate), Nothing)
        c.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildColumn3EditTemplate), Nothing)
        c.UniqueName = Global.A.M.A(90250)
        c.HeaderText = Global.A.M.A(90250)
        Return c
    End Function

    ''' <summary>
    ''' Column 4's view layout has two opening literals, both from key 44096. One comes before the
    ''' image and one between the image and the label.
    ''' </summary>
    Private Function BuildColumn4ItemLiteral1() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44096))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 21975
        traceData(3) = 30
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' An image beside the label in each view row. Its URL is not set here, so it must be given at
    ''' data bind for anything to show.
    ''' </summary>
    Private Function BuildColumn4ItemImage() As Image
        Dim c As New Image
        c.TemplateControl = Me
        c.ApplyStyleSheetSkin(Me)
        c.ID = Global.A.M.A(83653)
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 22005
        traceData(3) = 41
        traceData(4) = False
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    Private Function BuildColumn4ItemLiteral2() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44096))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 22046
        traceData(3) = 30
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    Private Function BuildColumn4ItemLabel() As Label
        Dim c As New Label
        c.TemplateControl = Me
        c.ApplyStyleSheetSkin(Me)
        c.ID = Global.A.M.A(83626)
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 22076
        traceData(3) = 57
        traceData(4) = False
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    Private Function BuildColumn4ItemLiteral3() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44157))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 22133
        traceData(3) = 26
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' Builds five children in order: literal, image, literal, label, then the shared closing
    ''' literal. This puts the image before the label inside the same wrapper.
    ''' </summary>
    Private Sub BuildColumn4ItemTemplate(ByVal container As Control)
        Dim literal1 As LiteralControl = BuildColumn4ItemLiteral1()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(literal1)
        Dim image1 As Image = BuildColumn4ItemImage()
        parser.AddParsedSubObject(image1)
        Dim literal2 As LiteralControl = BuildColumn4ItemLiteral2()
        parser.AddParsedSubObject(literal2)
        Dim label1 As Label = BuildColumn4ItemLabel()
        parser.AddParsedSubObject(label1)
        Dim literal3 As LiteralControl = BuildColumn4ItemLiteral3()
        parser.AddParsedSubObject(literal3)
    End Sub

    Private Function BuildColumn4EditLiteralOpen() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44096))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 22218
        traceData(3) = 30
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' The column 4 editor replaces both the image and the label with one combo box in edit mode,
    ''' using the same first-match typing as the other combos.
    ''' </summary>
    Private Function BuildColumn4EditComboBox() As RadComboBox
        Dim c As New RadComboBox
        c.TemplateControl = Me
        c.ApplyStyleSheetSkin(Me)
        c.ID = Global.A.M.A(83510)
        c.MarkFirstMatch = True
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 22248
        traceData(3) = 128
        traceData(4) = False
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    Private Function BuildColumn4EditLiteralClose() As LiteralControl
        Dim c As New LiteralControl(Global.A.M.A(44157))
        c.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = c
        traceData(2) = 22376
        traceData(3) = 26
        traceData(4) = True
        SetPageInspectorTraceData(traceData)
        Return c
    End Function

    ''' <summary>
    ''' The edit layout for column 4: the shared opening literal, the combo box, and the shared
    ''' closing literal, built fresh for each row that enters edit or insert mode.
    ''' </summary>
    Private Sub BuildColumn4EditTemplate(ByVal container As Control)
        Dim literalOpen As LiteralControl = BuildColumn4EditLiteralOpen()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(literalOpen)
        Dim comboBox1 As RadComboBox = BuildColumn4EditComboBox()
        parser.AddParsedSubObject(comboBox1)
        Dim literalClose As LiteralControl = BuildColumn4EditLiteralClose()
        parser.AddParsedSubObject(literalClose)
    End Sub

End Class

End Namespace
