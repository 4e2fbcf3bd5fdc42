' Builds the labor tab of the work order edit page in code: a Telerik RadGrid of labor rows inside
' a RadPageView, followed by a service bank balance label. MakeSvcBank is the entry point. It
' calls MakeLabor, which configures the master table view through ConfigureLaborGrid, and that
' overload then fills the column collection. Each template column pairs a read-only item template
' with an edit template, and each template builder adds a whitespace literal, the data control and
' a closing literal to its container, in that order. The grid and label are stored in the page
' fields gridLabor and lblServiceBankBalance, and grid events go to gridLabor_* handlers on this
' class. Most control builders also pass the new control to __PageInspector_SetTraceData.
Option Strict On
Imports GARRATO.GarroNex.BLL
Imports Unit = System.Web.UI.WebControls.Unit
Imports Infragistics.WebUI.WebSchedule
Imports Infragistics.WebUI.Shared
Imports System.Web.UI.WebControls
Namespace ASP
Partial Public Class workorderedit_aspx
    Inherits WorkorderEdit


#Region "labor.activityid"
    ''' <summary>
    ''' Returns the closing whitespace literal for the ActivityID item template, placed after the
    ''' label so the rendered markup keeps its indentation.
    ''' </summary>
    Private Function BuildActivityItemEnd() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "            ")
        ' Sets TemplateControl to this page so the literal resolves against the page even though
        ' it is created inside a grid template rather than directly in the page's control tree.
        ctrl.TemplateControl = Me
        ' The trace array has five slots: index 0 holds the new control, indexes 2 to 4 hold fixed
        ' values and a flag, and index 1 stays Nothing. The array is handed to
        ' __PageInspector_SetTraceData unchanged.
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 49791
        traceData(3) = 34
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Runs once for every grid item that shows the ActivityID column in read mode. It adds the
    ''' leading literal, the label and the trailing literal through IParserAccessor, so they become
    ''' the container's children in that order.
    ''' </summary>
    Private Sub BuildActivityItemTemplate(ByVal container As System.Web.UI.Control)
        Dim ctrl1 As System.Web.UI.LiteralControl = BuildLaborCol3Literal1()
        ' Casting the container to IParserAccessor and calling AddParsedSubObject is the same path
        ' the page parser uses, so these children are added exactly as if they came from markup.
        Dim __parser As System.Web.UI.IParserAccessor = container

        __parser.AddParsedSubObject(ctrl1)
        Dim lbl As System.Web.UI.WebControls.Label = BuildLaborCol3Label()
        __parser.AddParsedSubObject(lbl)
        Dim ctrl2 As System.Web.UI.LiteralControl = BuildActivityItemEnd()
        __parser.AddParsedSubObject(ctrl2)
    End Sub

    Private Function BuildActivityEditStart() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "                ")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 49892
        traceData(3) = 38
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the combo box shown when a labor row is in edit mode. Its ID is the name that code
    ''' reading the edited row must use to find it with FindControl.
    ''' </summary>
    Private Function BuildActivityCombo() As Telerik.Web.UI.RadComboBox
        Dim Template_control As Telerik.Web.UI.RadComboBox
        Template_control = New Telerik.Web.UI.RadComboBox()
        Template_control.TemplateControl = Me
        ' The style sheet skin is applied before any explicit property is set, so the values
        ' assigned below (ID, MarkFirstMatch) take precedence over the skin.
        Template_control.ApplyStyleSheetSkin(Page)
        Template_control.ID = "activityid_u477_69"

        ' As the user types, the combo highlights the first item whose text matches, so a row can
        ' be picked from the keyboard.
        Template_control.MarkFirstMatch = True

        Dim traceData(4) As Object
        traceData(0) = Template_control
        traceData(2) = 49930
        traceData(3) = 130
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return Template_control
    End Function

    Private Function BuildActivityEditEnd() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "            ")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 50060
        traceData(3) = 34
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Edit-mode counterpart of BuildActivityItemTemplate. It puts the combo between two whitespace
    ''' literals in the container of a row that is being edited.
    ''' </summary>
    Private Sub BuildActivityEditTemplate(ByVal container As System.Web.UI.Control)
        Dim ctrl1 As System.Web.UI.LiteralControl = BuildActivityEditStart()
        Dim __parser As System.Web.UI.IParserAccessor = container

        __parser.AddParsedSubObject(ctrl1)
        Dim combo As Telerik.Web.UI.RadComboBox = BuildActivityCombo()
        __parser.AddParsedSubObject(combo)
        Dim ctrl2 As System.Web.UI.LiteralControl = BuildActivityEditEnd()
        __parser.AddParsedSubObject(ctrl2)
    End Sub

    ''' <summary>
    ''' Creates the ActivityID column and wires its templates. The builders are created with Nothing
    ''' as the value-extraction delegate, so the grid does not pull edited values out of these
    ''' templates automatically; they must be read from the controls themselves.
    ''' </summary>
    Private Function BuildActivityColumn() As Telerik.Web.UI.GridTemplateColumn
        Dim col As New Telerik.Web.UI.GridTemplateColumn
        col.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(AddressOf BuildActivityItemTemplate, Nothing)
        col.EditItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(AddressOf BuildActivityEditTemplate, Nothing)
        ' UniqueName is the key by which code finds this column or its cells (for example
        ' item("ActivityID")), so changing it breaks any lookup by name.
        col.UniqueName = "ActivityID"
        col.HeaderText = "ActivityID"
        Return col
    End Function
#End Region

#Region "labor.DateStart"
    ''' <summary>
    ''' Leading whitespace literal for the DateStart item template. Its extra indentation matches
    ''' the text inside the cell rather than the column tag.
    ''' </summary>
    Private Function BuildDateStartItemStart() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "                ")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 50338
        traceData(3) = 38
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Read-only label for the DateStart cell. The ID it receives is what lookups in the item must
    ''' use, whatever the column is called.
    ''' </summary>
    Private Function BuildDateStartLabel() As System.Web.UI.WebControls.Label
        Dim Template_control As System.Web.UI.WebControls.Label
        Template_control = New System.Web.UI.WebControls.Label()
        Template_control.TemplateControl = Me
        Template_control.ApplyStyleSheetSkin(Page)
        Template_control.ID = "UserDefinedField1_u476_69"

        Dim traceData(4) As Object
        traceData(0) = Template_control
        traceData(2) = 50376
        traceData(3) = 52
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return Template_control
    End Function

    Private Function BuildDateStartItemEnd() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "            ")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 50428
        traceData(3) = 34
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the DateStart cell for rows in view mode: literal, label, literal, added in that
    ''' order, which is also the order in which they render.
    ''' </summary>
    Private Sub BuildDateStartItemTemplate(ByVal container As System.Web.UI.Control)
        Dim ctrl1 As System.Web.UI.LiteralControl = BuildDateStartItemStart()
        Dim __parser As System.Web.UI.IParserAccessor = container

        __parser.AddParsedSubObject(ctrl1)
        Dim lbl As System.Web.UI.WebControls.Label = BuildDateStartLabel()
        __parser.AddParsedSubObject(lbl)
        Dim ctrl2 As System.Web.UI.LiteralControl = BuildDateStartItemEnd()
        __parser.AddParsedSubObject(ctrl2)
    End Sub

    Private Function BuildDateStartEditStart() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "                ")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 50529
        traceData(3) = 38
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Date-and-time picker used when a labor row is edited. Its value is set and read by ID,
    ''' because the template does not extract values on its own.
    ''' </summary>
    Private Function BuildDateStartPicker() As Telerik.Web.UI.RadDateTimePicker
        Dim Template_control As Telerik.Web.UI.RadDateTimePicker
        Template_control = New Telerik.Web.UI.RadDateTimePicker()
        Template_control.TemplateControl = Me
        Template_control.ApplyStyleSheetSkin(Page)
        Template_control.ID = "DateStart_u476_69"

        Dim traceData(4) As Object
        traceData(0) = Template_control
        traceData(2) = 50567
        traceData(3) = 122
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return Template_control
    End Function

    Private Function BuildDateStartEditEnd() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "            ")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 50689
        traceData(3) = 34
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Edit template for DateStart: places the picker between two whitespace literals inside the
    ''' edited row's cell container.
    ''' </summary>
    Private Sub BuildDateStartEditTemplate(ByVal container As System.Web.UI.Control)
        Dim ctrl1 As System.Web.UI.LiteralControl = BuildDateStartEditStart()
        Dim __parser As System.Web.UI.IParserAccessor = container

        __parser.AddParsedSubObject(ctrl1)
        Dim picker As Telerik.Web.UI.RadDateTimePicker = BuildDateStartPicker()
        __parser.AddParsedSubObject(picker)
        Dim ctrl2 As System.Web.UI.LiteralControl = BuildDateStartEditEnd()
        __parser.AddParsedSubObject(ctrl2)
    End Sub

    ''' <summary>
    ''' Creates the DateStart template column. HeaderText and UniqueName are both "DateStart", and
    ''' the edit template replaces the item template only while the row is in edit mode.
    ''' </summary>
    Private Function BuildDateStartColumn() As Telerik.Web.UI.GridTemplateColumn
        Dim col As New Telerik.Web.UI.GridTemplateColumn
        col.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(AddressOf BuildDateStartItemTemplate, Nothing)
        col.EditItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(AddressOf BuildDateStartEditTemplate, Nothing)
        col.HeaderText = "DateStart"
        col.UniqueName = "DateStart"
        Return col
    End Function
#End Region

#Region "labor.DateEnd"
    ''' <summary>
    ''' Leading whitespace literal for the DateEnd item template.
    ''' </summary>
    Private Function BuildDateEndItemStart() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "                ")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 50965
        traceData(3) = 38
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Read-only label for the DateEnd cell. Any handler that fills this cell must use the ID set
    ''' below, which does not match the column name.
    ''' </summary>
    Private Function BuildDateEndLabel() As System.Web.UI.WebControls.Label
        Dim Template_control As System.Web.UI.WebControls.Label
        Template_control = New System.Web.UI.WebControls.Label()
        Template_control.TemplateControl = Me
        Template_control.ApplyStyleSheetSkin(Page)
        Template_control.ID = "Description_u477_69"

        Dim traceData(4) As Object
        traceData(0) = Template_control
        traceData(2) = 51003
        traceData(3) = 51
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return Template_control
    End Function

    Private Function BuildDateEndItemEnd() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "            ")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 51054
        traceData(3) = 34
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the DateEnd cell for rows in view mode from a literal, the label and a closing
    ''' literal.
    ''' </summary>
    Private Sub BuildDateEndItemTemplate(ByVal container As System.Web.UI.Control)
        Dim ctrl1 As System.Web.UI.LiteralControl = BuildDateEndItemStart()
        Dim __parser As System.Web.UI.IParserAccessor = container

        __parser.AddParsedSubObject(ctrl1)
        Dim lbl As System.Web.UI.WebControls.Label = BuildDateEndLabel()
        __parser.AddParsedSubObject(lbl)
        Dim ctrl2 As System.Web.UI.LiteralControl = BuildDateEndItemEnd()
        __parser.AddParsedSubObject(ctrl2)
    End Sub

    Private Function BuildDateEndEditStart() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "                ")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 51155
        traceData(3) = 38
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Date-and-time picker that replaces the DateEnd label when the row enters in-place edit mode.
    ''' </summary>
    Private Function BuildDateEndPicker() As Telerik.Web.UI.RadDateTimePicker
        Dim Template_control As Telerik.Web.UI.RadDateTimePicker
        Template_control = New Telerik.Web.UI.RadDateTimePicker()
        Template_control.TemplateControl = Me
        Template_control.ApplyStyleSheetSkin(Page)
        Template_control.ID = "DateEnd_u476_69"

        Dim traceData(4) As Object
        traceData(0) = Template_control
        traceData(2) = 51193
        traceData(3) = 121
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return Template_control
    End Function

    Private Function BuildDateEndEditEnd() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "            ")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 51314
        traceData(3) = 34
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Edit template for DateEnd. It follows the same literal, control, literal order as every
    ''' other edit template in this file.
    ''' </summary>
    Private Sub BuildDateEndEditTemplate(ByVal container As System.Web.UI.Control)
        Dim ctrl1 As System.Web.UI.LiteralControl = BuildDateEndEditStart()
        Dim __parser As System.Web.UI.IParserAccessor = container

        __parser.AddParsedSubObject(ctrl1)
        Dim picker As Telerik.Web.UI.RadDateTimePicker = BuildDateEndPicker()
        __parser.AddParsedSubObject(picker)
        Dim ctrl2 As System.Web.UI.LiteralControl = BuildDateEndEditEnd()
        __parser.AddParsedSubObject(ctrl2)
    End Sub

    ''' <summary>
    ''' Creates the DateEnd template column. Both templates are built fresh for each grid item that
    ''' needs them, through the delegate passed to CompiledBindableTemplateBuilder.
    ''' </summary>
    Private Function BuildDateEndColumn() As Telerik.Web.UI.GridTemplateColumn
        Dim col As New Telerik.Web.UI.GridTemplateColumn
        col.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(AddressOf BuildDateEndItemTemplate, Nothing)
        col.EditItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(AddressOf BuildDateEndEditTemplate, Nothing)
        col.HeaderText = "DateEnd"
        col.UniqueName = "DateEnd"
        Return col
    End Function
#End Region

#Region "labor.notes"
    ''' <summary>
    ''' Leading whitespace literal for the Notes item template.
    ''' </summary>
    Private Function BuildNotesItemStart() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "                ")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 51589
        traceData(3) = 38
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Label that shows a row's notes in view mode. The ID differs from the edit text box only in
    ''' the u476/u477 part, so lookups must use the exact string.
    ''' </summary>
    Private Function BuildNotesLabel() As System.Web.UI.WebControls.Label
        Dim Template_control As System.Web.UI.WebControls.Label
        Template_control = New System.Web.UI.WebControls.Label()
        Template_control.TemplateControl = Me
        Template_control.ApplyStyleSheetSkin(Page)
        Template_control.ID = "notes_u476_69"

        Dim traceData(4) As Object
        traceData(0) = Template_control
        traceData(2) = 51627
        traceData(3) = 54
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return Template_control
    End Function

    Private Function BuildNotesItemEnd() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "            ")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 51681
        traceData(3) = 34
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the Notes cell for rows in view mode: whitespace, label, whitespace.
    ''' </summary>
    Private Sub BuildNotesItemTemplate(ByVal container As System.Web.UI.Control)
        Dim ctrl1 As System.Web.UI.LiteralControl = BuildNotesItemStart()
        Dim __parser As System.Web.UI.IParserAccessor = container

        __parser.AddParsedSubObject(ctrl1)
        Dim lbl As System.Web.UI.WebControls.Label = BuildNotesLabel()
        __parser.AddParsedSubObject(lbl)
        Dim ctrl2 As System.Web.UI.LiteralControl = BuildNotesItemEnd()
        __parser.AddParsedSubObject(ctrl2)
    End Sub

    Private Function BuildNotesEditStart() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "                ")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 51782
        traceData(3) = 38
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Multi-line text box used to edit notes in place.
    ''' </summary>
    Private Function BuildNotesTextBox() As System.Web.UI.WebControls.TextBox
        Dim Template_control As System.Web.UI.WebControls.TextBox
        Template_control = New System.Web.UI.WebControls.TextBox()
        Template_control.TemplateControl = Me
        Template_control.ApplyStyleSheetSkin(Page)
        Template_control.ID = "notes_u477_69"

        ' With view state off, the box keeps nothing in view state across postbacks. Text typed by
        ' the user still arrives through the posted form, but any text set in code must be set
        ' again on each request.
        Template_control.EnableViewState = False

        ' Columns and Rows set the box's character size (140 wide, 30 high). The percentage width
        ' set below then makes it fill the cell horizontally.
        Template_control.Columns = 140
        Template_control.Rows = 30
        Template_control.TextMode = TextBoxMode.MultiLine
        Template_control.Width = New Unit(100.0#, UnitType.Percentage)

        Dim traceData(4) As Object
        traceData(0) = Template_control
        traceData(2) = 51820
        traceData(3) = 180
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return Template_control
    End Function

    Private Function BuildNotesEditEnd() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "            ")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 52000
        traceData(3) = 34
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Edit template for Notes: places the text box between two whitespace literals in the edited
    ''' row's cell.
    ''' </summary>
    Private Sub BuildNotesEditTemplate(ByVal container As System.Web.UI.Control)
        Dim ctrl1 As System.Web.UI.LiteralControl = BuildNotesEditStart()
        Dim __parser As System.Web.UI.IParserAccessor = container

        __parser.AddParsedSubObject(ctrl1)
        Dim txt As System.Web.UI.WebControls.TextBox = BuildNotesTextBox()
        __parser.AddParsedSubObject(txt)
        Dim ctrl2 As System.Web.UI.LiteralControl = BuildNotesEditEnd()
        __parser.AddParsedSubObject(ctrl2)
    End Sub

    ''' <summary>
    ''' Creates the Notes template column, which pairs the label template with the text box
    ''' template.
    ''' </summary>
    Private Function BuildNotesColumn() As Telerik.Web.UI.GridTemplateColumn
        Dim col As New Telerik.Web.UI.GridTemplateColumn
        col.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(AddressOf BuildNotesItemTemplate, Nothing)
        col.EditItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(AddressOf BuildNotesEditTemplate, Nothing)
        col.HeaderText = "Notes"
        col.UniqueName = "Notes"
        Return col
    End Function
#End Region

    ''' <summary>
    ''' Read-only bound column that shows the row's "sumlabor" field as currency.
    ''' </summary>
    Private Function MakeLaborTotals() As Telerik.Web.UI.GridBoundColumn
        Dim col As New Telerik.Web.UI.GridBoundColumn
        col.DataField = "sumlabor"
        col.UniqueName = "sumlabor"
        col.HeaderText = "sumlabor"
        ' Typing the column as Decimal lets "{0:C}" format it with the current culture's currency
        ' format, so a value of 12.5 shows as "$12.50" under en-US.
        col.DataType = GetType(Decimal)
        col.DataFormatString = "{0:C}"
        Return col

    End Function

    ''' <summary>
    ''' Read-only bound column for the row's "sumservice" field. It is formatted as currency in the
    ''' same way as sumlabor.
    ''' </summary>
    Private Function MakeSvcTotals() As Telerik.Web.UI.GridBoundColumn
        Dim col As New Telerik.Web.UI.GridBoundColumn
        col.DataField = "sumservice"
        col.UniqueName = "sumservice"
        col.HeaderText = "sumservice"
        col.DataType = GetType(Decimal)
        col.DataFormatString = "{0:C}"
        Return col

    End Function

    ''' <summary>
    ''' Fixes the select column header at 16 pixels, enough for the edit.gif image button.
    ''' </summary>
    Private Sub SetSelectHeaderWidth(ByVal Item As System.Web.UI.WebControls.TableItemStyle)
        Item.Width = New System.Web.UI.WebControls.Unit(16.0#, System.Web.UI.WebControls.UnitType.Pixel)
    End Sub
    ''' <summary>
    ''' Image button column that raises the "Select" command. The grid passes this command to
    ''' gridLabor_ItemCommand, which is wired in MakeLabor.
    ''' </summary>
    Private Function MakeSelectColumn() As Telerik.Web.UI.GridButtonColumn
        Dim tmpvar As New Telerik.Web.UI.GridButtonColumn
        tmpvar.CommandName = "Select"
        tmpvar.ImageUrl = "graphics/edit.gif"
        tmpvar.UniqueName = "SelectColumn"
        tmpvar.ButtonType = Telerik.Web.UI.GridButtonColumnType.ImageButton
        ' The header style is passed by reference, so the width set in SetSelectHeaderWidth
        ' changes this column's header directly.
        SetSelectHeaderWidth(tmpvar.HeaderStyle)
        Return tmpvar
    End Function

    ''' <summary>
    ''' Bound column for the row's AssetId. Display is False, so the value stays in the grid's items
    ''' but is not shown to the user.
    ''' </summary>
    Private Function ChildFlagCol() As Telerik.Web.UI.GridBoundColumn
        Dim col As New Telerik.Web.UI.GridBoundColumn
        col.DataField = "AssetId"
        ' DataType is Guid, so the bound value is treated as a GUID rather than text.
        col.DataType = GetType(Guid)
        col.Display = False
        col.UniqueName = "AssetId"
        Return col

    End Function

    ''' <summary>
    ''' Fixes the delete column header at 24 pixels, slightly wider than the select column.
    ''' </summary>
    Private Sub SetDeleteHeaderWidth(ByVal Item As System.Web.UI.WebControls.TableItemStyle)
        Item.Width = New System.Web.UI.WebControls.Unit(24.0#, System.Web.UI.WebControls.UnitType.Pixel)
    End Sub
    ''' <summary>
    ''' Image button column that raises the "Delete" command. The browser shows ConfirmText first,
    ''' and the command posts back only if the user presses OK.
    ''' </summary>
    Private Function MakeDeleteColumn() As Telerik.Web.UI.GridButtonColumn
        Dim tmpvar As New Telerik.Web.UI.GridButtonColumn
        tmpvar.CommandName = "Delete"
        tmpvar.ImageUrl = "graphics/delete.gif"
        tmpvar.UniqueName = "DeleteColumn"
        tmpvar.ConfirmText = "Press Ok to delete this item, or cancel to abort"
        tmpvar.ButtonType = Telerik.Web.UI.GridButtonColumnType.ImageButton
        SetDeleteHeaderWidth(tmpvar.HeaderStyle)
        Return tmpvar
    End Function


    ''' <summary>
    ''' Adds the grid's columns in display order, so the order of the Add calls is the left-to-right
    ''' order in the rendered grid: edit command column, two leading template columns, ActivityID,
    ''' DateStart, DateEnd, Notes, the two totals, select, hidden AssetId, then delete.
    ''' </summary>
    Private Sub ConfigureLaborGrid(ByVal Columns As Telerik.Web.UI.GridColumnCollection)
        ' The edit command column comes first so its edit, update and cancel buttons sit at the
        ' left edge of every row.
        Dim CommandColumn As Telerik.Web.UI.GridEditCommandColumn = BuildLaborEditColumn()
        Columns.Add(CommandColumn)

        Dim TemplateColumn As Telerik.Web.UI.GridTemplateColumn = BuildLaborCol1()
        Columns.Add(TemplateColumn)

        Dim TemplateColumn0 As Telerik.Web.UI.GridTemplateColumn = BuildLaborCol2()
        Columns.Add(TemplateColumn0)

        Dim TemplateColumn2 As Telerik.Web.UI.GridTemplateColumn = BuildActivityColumn()
        Columns.Add(TemplateColumn2)

        Dim TemplateColumn3 As Telerik.Web.UI.GridTemplateColumn = BuildDateStartColumn()
        Columns.Add(TemplateColumn3)

        Dim TemplateColumn4 As Telerik.Web.UI.GridTemplateColumn = BuildDateEndColumn()
        Columns.Add(TemplateColumn4)

        Dim TemplateColumn5 As Telerik.Web.UI.GridTemplateColumn = BuildNotesColumn()
        Columns.Add(TemplateColumn5)
        'totals
        Dim laborTotal As Telerik.Web.UI.GridBoundColumn = MakeLaborTotals()
        ' sumlabor is added before sumservice, so the labor total sits to the left of the service
        ' total.
        Columns.Add(laborTotal)
        Dim svcTotal As Telerik.Web.UI.GridBoundColumn = MakeSvcTotals()
        Columns.Add(svcTotal)

        ' The same variable is reused for the select and delete button columns; each one is added
        ' before the variable is reassigned, so both columns stay in the collection.
        Dim col As Telerik.Web.UI.GridButtonColumn = MakeSelectColumn()
        Columns.Add(col)

        ' The hidden AssetId column is placed between select and delete. Because it is not
        ' displayed, select and delete appear next to each other.
        Dim flagCol As Telerik.Web.UI.GridBoundColumn = ChildFlagCol()
        Columns.Add(flagCol)
        col = MakeDeleteColumn()
        Columns.Add(col)
    End Sub

#Region "grid "
    ''' <summary>
    ''' Configures the master table view. This overload takes a GridTableView, while the other takes
    ''' the column collection, and it calls that overload last so the columns are added after the
    ''' view-level settings.
    ''' </summary>
    Private Sub ConfigureLaborGrid(ByVal MasterTableView As Telerik.Web.UI.GridTableView)
        ' The command item (the bar with grid-level commands) is built from
        ' BuildLaborCommandItemTemplate each time the grid creates it.
        MasterTableView.CommandItemTemplate = New System.Web.UI.CompiledTemplateBuilder(AddressOf BuildLaborCommandItemTemplate)
        ' The grid reads only the data fields that its columns reference, instead of every field
        ' in the data source.
        MasterTableView.RetrieveAllDataFields = False
        ' InPlace edit mode swaps each template column's item template for its edit template
        ' within the same row, rather than opening a separate edit form.
        MasterTableView.EditMode = Telerik.Web.UI.GridEditMode.InPlace
        ' The command item bar is rendered below the data rows.
        MasterTableView.CommandItemDisplay = Telerik.Web.UI.GridCommandItemDisplay.Bottom


        ' Edit form settings are applied even though editing is in place, so they take effect only
        ' if EditMode is changed.
        BuildLaborEditFormSettings(MasterTableView.EditFormSettings)

        ConfigureLaborGrid(MasterTableView.Columns)
    End Sub
    ''' <summary>
    ''' Creates the labor RadGrid, stores it in gridLabor, configures client settings and the master
    ''' table view, and wires its event handlers.
    ''' </summary>
    Private Function MakeLabor() As Telerik.Web.UI.RadGrid
        Dim grid As New Telerik.Web.UI.RadGrid
        ' The field is assigned before any configuration, so the page's handlers refer to this
        ' same grid instance through gridLabor.
        gridLabor = grid
        ' The skin is applied first so that the ID and the AutoGenerateColumns setting below take
        ' precedence over skin values.
        grid.ApplyStyleSheetSkin(Page)
        grid.ID = "gridLabor"
        ' Columns come only from ConfigureLaborGrid. Turning this off keeps the grid from adding a
        ' column for every field in the data source.
        grid.AutoGenerateColumns = False
        BuildLaborClientSettings(grid.ClientSettings)
        ConfigureLaborGrid(grid.MasterTableView)

        ' ItemCommand receives the Select, Delete and edit commands from the button columns.
        ' ItemDataBound and ItemCreated run per row, after binding and after creation
        ' respectively.
        AddHandler grid.ItemCommand, AddressOf gridLabor_ItemCommand
        AddHandler grid.ItemDataBound, AddressOf gridLabor_ItemDataBound
        ' NeedDataSource is raised whenever the grid must rebind, such as on first load, paging or
        ' after an edit command, so gridLabor_NeedDataSource is where the rows come from.
        AddHandler grid.NeedDataSource, AddressOf gridLabor_NeedDataSource
        AddHandler grid.ItemCreated, AddressOf gridLabor_ItemCreated

        ' Reports the grid to the same trace routine as the smaller controls, using the same slot
        ' layout.
        Dim traceData(4) As Object
        traceData(0) = grid
        traceData(2) = 46339
        traceData(3) = 7344
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return grid
    End Function
#End Region

#Region "servicebank panel "
    ''' <summary>
    ''' Whitespace literal that follows the labor grid inside the page view. It has no
    ''' TemplateControl set because it is added directly to the page view, not to a template.
    ''' </summary>
    Private Function BuildServiceBankLiteral3() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "        ")
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 53683
        traceData(3) = 42
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    Private Function BuildServiceBankLiteral4() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "        ")
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 53753
        traceData(3) = 18
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function
    ''' <summary>
    ''' Creates the service bank balance label, stores it in lblServiceBankBalance, and starts it
    ''' with empty text at full width.
    ''' </summary>
    Private Function MakeServiceBankBalance() As System.Web.UI.WebControls.Label
        Dim lbl As New System.Web.UI.WebControls.Label
        ' The field is assigned so other page code can set the balance text on this exact
        ' instance.
        lblServiceBankBalance = lbl
        lbl.ApplyStyleSheetSkin(Page)
        lbl.ID = "lblServiceBankBalance"
        ' With view state off, text set in code is not restored on postback, so the balance has to
        ' be set again on every request or the label shows empty.
        lbl.EnableViewState = False
        lbl.Text = ""
        lbl.Width = New System.Web.UI.WebControls.Unit(100.0#, System.Web.UI.WebControls.UnitType.Percentage)

        Dim traceData(4) As Object
        traceData(0) = lbl
        traceData(2) = 53771
        traceData(3) = 131
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return lbl
    End Function
    Private Function BuildServiceBankLiteral5() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "        ")
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 53902
        traceData(3) = 38
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function
    ''' <summary>
    ''' Builds the page view pv5, which is the labor tab. Its children are added in rendering order:
    ''' two leading literals, the labor grid, two literals, the balance label and a closing literal.
    ''' </summary>
    Private Function MakeSvcBank() As Telerik.Web.UI.RadPageView
        Dim RadPageView As New Telerik.Web.UI.RadPageView
        ' pv5 is assigned before children are added, so the field refers to the page view that
        ' actually holds the grid.
        pv5 = RadPageView
        RadPageView.ApplyStyleSheetSkin(Page)

        RadPageView.ID = "pv5"

        Dim ctrl1 As System.Web.UI.LiteralControl = BuildPageViewsLiteral2()
        ' Children go through IParserAccessor.AddParsedSubObject, the same way the parser adds
        ' markup content, so their order here sets their order in the page view's Controls
        ' collection.
        Dim __parser As System.Web.UI.IParserAccessor = RadPageView

        __parser.AddParsedSubObject(ctrl1)


        Dim ctrl2 As System.Web.UI.LiteralControl = BuildPageViewsLiteral3()
        __parser.AddParsedSubObject(ctrl2)


        'Labor grid
        Dim grid As Telerik.Web.UI.RadGrid = MakeLabor()
        ' The grid built by MakeLabor becomes a child of the page view, so it renders only when
        ' this tab is visible.
        __parser.AddParsedSubObject(grid)

        Dim ctrl3 As System.Web.UI.LiteralControl = BuildServiceBankLiteral3()
        __parser.AddParsedSubObject(ctrl3)

        Dim ctrl4 As System.Web.UI.LiteralControl = BuildServiceBankLiteral4()
        __parser.AddParsedSubObject(ctrl4)


        'SERVICE BANK
        Dim lbl As System.Web.UI.WebControls.Label = MakeServiceBankBalance()
        ' The balance label is added after the grid and its separating literals, so it appears
        ' below the labor rows.
        __parser.AddParsedSubObject(lbl)

        Dim ctrl5 As System.Web.UI.LiteralControl = BuildServiceBankLiteral5()
        __parser.AddParsedSubObject(ctrl5)

        ' After all children are in place, the page view itself is reported with the same
        ' five-slot layout used for every other control.
        Dim traceData(4) As Object
        traceData(0) = RadPageView
        traceData(2) = 46245
        traceData(3) = 7717
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return RadPageView
    End Function
    ''' <summary>
    ''' Whitespace literal that is not placed in a template, so it does not set TemplateControl.
    ''' </summary>
    Private Function BuildTrailingLiteral1() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "        ")
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 53962
        traceData(3) = 14
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function
    Private Function BuildTrailingLiteral2() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "        ")
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 54021
        traceData(3) = 18
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    Private Function BuildTrailingLiteral3() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "        ")
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 54053
        traceData(3) = 18
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function
    ''' <summary>
    ''' Turns off column resizing in the given resizing settings.
    ''' </summary>
    Private Sub DisableColumnResize(ByVal settings As Telerik.Web.UI.GridResizing)
        settings.AllowColumnResize = False
    End Sub

    ''' <summary>
    ''' Overload that takes the whole client settings object and forwards its Resizing part, so
    ''' callers holding GridClientSettings can pass it directly.
    ''' </summary>
    Private Sub DisableColumnResize(ByVal settings As Telerik.Web.UI.GridClientSettings)
        DisableColumnResize(settings.Resizing)
    End Sub
    ''' <summary>
    ''' Whitespace literal for the start of a template. It sets TemplateControl because it belongs
    ''' to template content.
    ''' </summary>
    Private Function BuildLinkTemplateStart() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "        ")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 54693
        traceData(3) = 30
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Whitespace literal used as the link button's inner content. It is passed to
    ''' BuildSelectLinkButton's parser accessor, so it becomes the button's child.
    ''' </summary>
    Private Function BuildLinkButtonText() As System.Web.UI.LiteralControl
        Dim ctrl As New System.Web.UI.LiteralControl(ControlChars.CrLf & "        ")
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 54851
        traceData(3) = 77
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function
    ''' <summary>
    ''' Link button that raises the "Select" command, the same command name as the select image
    ''' column. When placed in a grid item, its click goes through the grid's ItemCommand.
    ''' </summary>
    Private Function BuildSelectLinkButton() As System.Web.UI.WebControls.LinkButton
        Dim LinkButton As New System.Web.UI.WebControls.LinkButton
        LinkButton.TemplateControl = Me
        LinkButton.ApplyStyleSheetSkin(Page)
        LinkButton.ID = "button"
        ' CommandName travels with the click event, so handlers can tell this button apart by
        ' comparing it with "Select".
        LinkButton.CommandName = "Select"

        ' The literal is added as a parsed child, so the button renders it as its inner content.
        Dim ctrl As System.Web.UI.LiteralControl = BuildLinkButtonText()
        Dim __parser As System.Web.UI.IParserAccessor = LinkButton

        __parser.AddParsedSubObject(ctrl)

        ' The DataBinding handler runs when the button is data-bound, so values set there reflect
        ' the current data item.
        AddHandler LinkButton.DataBinding, AddressOf Me.__DataBinding__control480

        ' The button is reported only after its child literal and handler are in place.
        Dim traceData(4) As Object
        traceData(0) = LinkButton
        traceData(2) = 54723
        traceData(3) = 222
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return LinkButton
    End Function

#End Region
End Class
End Namespace
