Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
    Partial Public Class workorderedit_aspx
        Inherits WorkorderEdit

        <DebuggerNonUserCode()>
        Private Function BuildLoanDate1ItemOpen() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ' Setting TemplateControl to the page makes this control resolve relative paths and
            ' template context against the page, not against the grid cell it is later parented
            ' to.
            ctl.TemplateControl = Me
            ' Five-slot array handed to SetPageInspectorTraceData. Slot 0 holds the control just
            ' built, slot 1 is left as Nothing, and the remaining slots are fixed values set per
            ' control; every builder in this class follows the same layout.
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 71857
            traceData(3) = 38
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Builds the label that shows the first date in a row's read-only cell. A new Label is
        ''' created on every call, so each grid row owns its own instance and no state is shared
        ''' between rows.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanDate1ItemLabel() As Label
            Dim ctl As Label = New Label()
            ctl.TemplateControl = Me
            ' The stylesheet skin is applied before any property is assigned, so later assignments
            ' override skin values instead of being overwritten by them. Moving this call below
            ' the property setters would reverse that precedence.
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = ""
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 71895
            traceData(3) = 50
            traceData(4) = False
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Closing literal for the view-mode cell of the first date column, paired with
        ''' BuildLoanDate1ItemOpen.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanDate1ItemClose() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 71945
            traceData(3) = 34
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Used as the ItemTemplate callback for the first date column. The grid calls it once for
        ''' each row it displays, passing that row's cell as container. The three controls become
        ''' the cell's children in the order they are added, which is also their render order.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanDate1ItemTemplate(ByVal container As Control)
            Dim openLiteral As LiteralControl = BuildLoanDate1ItemOpen()
            ' Casting to IParserAccessor sends the children through AddParsedSubObject, the same
            ' entry point that markup parsing uses. The container can therefore accept or reject
            ' them exactly as it would parsed content.
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(openLiteral)
            Dim dateLabel As Label = BuildLoanDate1ItemLabel()
            parser.AddParsedSubObject(dateLabel)
            Dim closeLiteral As LiteralControl = BuildLoanDate1ItemClose()
            parser.AddParsedSubObject(closeLiteral)
        End Sub

        ''' <summary>
        ''' Opening literal for the edit-mode cell of the first date column.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanDate1EditOpen() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 72046
            traceData(3) = 38
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Builds the date-time picker that replaces the label when a row is edited. The DirectCast
        ''' to Control makes these assignments go to the base Control members.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanDate1EditPicker() As RadDateTimePicker
            Dim ctl As RadDateTimePicker = New RadDateTimePicker()
            DirectCast(ctl, Control).TemplateControl = Me
            DirectCast(ctl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctl, Control).ID = ""
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 72084
            traceData(3) = 120
            traceData(4) = False
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLoanDate1EditClose() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 72204
            traceData(3) = 34
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' EditItemTemplate callback for the first date column. With the InPlace edit mode set in
        ''' BuildLoanMasterTableView, the edited row shows this open literal, picker and close
        ''' literal in place of the label trio.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanDate1EditTemplate(ByVal container As Control)
            Dim openLiteral As LiteralControl = BuildLoanDate1EditOpen()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(openLiteral)
            Dim datePicker As RadDateTimePicker = BuildLoanDate1EditPicker()
            parser.AddParsedSubObject(datePicker)
            Dim closeLiteral As LiteralControl = BuildLoanDate1EditClose()
            parser.AddParsedSubObject(closeLiteral)
        End Sub

        ''' <summary>
        ''' Joins the two date templates into one column. Rows in view mode are filled by
        ''' BuildLoanDate1ItemTemplate and the row being edited by BuildLoanDate1EditTemplate.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanDateColumn1() As GridTemplateColumn
            Dim column As GridTemplateColumn = New GridTemplateColumn()
            ' Passing Nothing as the second argument supplies no extract-values delegate. As a
            ' result, this builder pulls no values out of its edit controls on its own.
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanDate1ItemTemplate), Nothing)
            column.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanDate1EditTemplate), Nothing)
            DirectCast(column, GridColumn).HeaderText = ""
            DirectCast(column, GridColumn).UniqueName = ""
            Return column
        End Function

        ''' <summary>
        ''' The second date column repeats the first column's structure exactly: a literal, a label
        ''' and a literal for view mode, and the same with a picker for edit mode. Keep the two in
        ''' step when changing either.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanDate2ItemOpen() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 72470
            traceData(3) = 38
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' View-mode label for the second date. Like the first, a new instance is made for each
        ''' row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanDate2ItemLabel() As Label
            Dim ctl As Label = New Label()
            ctl.TemplateControl = Me
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = ""
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 72508
            traceData(3) = 53
            traceData(4) = False
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Closing literal of the second date column's view cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanDate2ItemClose() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 72561
            traceData(3) = 34
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' ItemTemplate callback for the second date column. It adds open, label and close in that
        ''' order, mirroring BuildLoanDate1ItemTemplate.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanDate2ItemTemplate(ByVal container As Control)
            Dim openLiteral As LiteralControl = BuildLoanDate2ItemOpen()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(openLiteral)
            Dim dateLabel As Label = BuildLoanDate2ItemLabel()
            parser.AddParsedSubObject(dateLabel)
            Dim closeLiteral As LiteralControl = BuildLoanDate2ItemClose()
            parser.AddParsedSubObject(closeLiteral)
        End Sub

        ''' <summary>
        ''' Opening literal of the second date column's edit cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanDate2EditOpen() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 72662
            traceData(3) = 38
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Edit-mode picker for the second date. It is skinned before its ID is set, as in the
        ''' first date column.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanDate2EditPicker() As RadDateTimePicker
            Dim ctl As RadDateTimePicker = New RadDateTimePicker()
            DirectCast(ctl, Control).TemplateControl = Me
            DirectCast(ctl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctl, Control).ID = ""
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 72700
            traceData(3) = 123
            traceData(4) = False
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Closing literal of the second date column's edit cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanDate2EditClose() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 72823
            traceData(3) = 34
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' EditItemTemplate callback for the second date column. It is used only for the row the
        ''' grid currently has in edit mode.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanDate2EditTemplate(ByVal container As Control)
            Dim openLiteral As LiteralControl = BuildLoanDate2EditOpen()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(openLiteral)
            Dim datePicker As RadDateTimePicker = BuildLoanDate2EditPicker()
            parser.AddParsedSubObject(datePicker)
            Dim closeLiteral As LiteralControl = BuildLoanDate2EditClose()
            parser.AddParsedSubObject(closeLiteral)
        End Sub

        ''' <summary>
        ''' Column object for the second date. It gets its own pair of builders, so the two date
        ''' columns never share control instances.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanDateColumn2() As GridTemplateColumn
            Dim column As GridTemplateColumn = New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanDate2ItemTemplate), Nothing)
            column.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanDate2EditTemplate), Nothing)
            DirectCast(column, GridColumn).HeaderText = ""
            DirectCast(column, GridColumn).UniqueName = ""
            Return column
        End Function

        ''' <summary>
        ''' Opening literal for the notes column's view cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanNotesItemOpen() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 73079
            traceData(3) = 38
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Label showing the notes text in read-only rows.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanNotesItemLabel() As Label
            Dim ctl As Label = New Label()
            ctl.TemplateControl = Me
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = ""
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 73117
            traceData(3) = 52
            traceData(4) = False
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Closing literal for the notes view cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanNotesItemClose() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 73169
            traceData(3) = 34
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' ItemTemplate callback for the notes column. It runs for each displayed row and adds the
        ''' literal, label and literal as that row's cell children.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanNotesItemTemplate(ByVal container As Control)
            Dim openLiteral As LiteralControl = BuildLoanNotesItemOpen()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(openLiteral)
            Dim notesLabel As Label = BuildLoanNotesItemLabel()
            parser.AddParsedSubObject(notesLabel)
            Dim closeLiteral As LiteralControl = BuildLoanNotesItemClose()
            parser.AddParsedSubObject(closeLiteral)
        End Sub

        ''' <summary>
        ''' Opening literal for the notes edit cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanNotesEditOpen() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 73270
            traceData(3) = 38
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' The notes editor is a ten-row multiline text box, so long notes can be typed in the
        ''' edited row without resizing.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanNotesEditTextBox() As TextBox
            Dim ctl As TextBox = New TextBox()
            ctl.TemplateControl = Me
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = ""
            ' Turning view state off keeps the notes text out of the page's view state payload.
            ' The text the user typed still arrives with the posted form values.
            ctl.EnableViewState = False
            ctl.Rows = 10
            ctl.TextMode = TextBoxMode.MultiLine
            ' A value of 100.0 with UnitType.Percentage renders as a width of 100%, so the box
            ' fills whatever width the notes column is given.
            ctl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 73308
            traceData(3) = 164
            traceData(4) = False
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Closing literal for the notes edit cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanNotesEditClose() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 73472
            traceData(3) = 34
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' EditItemTemplate callback for the notes column. It places the multiline box between the
        ''' two literals.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanNotesEditTemplate(ByVal container As Control)
            Dim openLiteral As LiteralControl = BuildLoanNotesEditOpen()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(openLiteral)
            Dim notesBox As TextBox = BuildLoanNotesEditTextBox()
            parser.AddParsedSubObject(notesBox)
            Dim closeLiteral As LiteralControl = BuildLoanNotesEditClose()
            parser.AddParsedSubObject(closeLiteral)
        End Sub

        ''' <summary>
        ''' Notes column built from the two notes templates. Like the date columns, it passes
        ''' Nothing, so no extract-values delegate is supplied.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanNotesColumn() As GridTemplateColumn
            Dim column As GridTemplateColumn = New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanNotesItemTemplate), Nothing)
            column.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanNotesEditTemplate), Nothing)
            DirectCast(column, GridColumn).HeaderText = ""
            DirectCast(column, GridColumn).UniqueName = ""
            Return column
        End Function

        ''' <summary>
        ''' Opening literal for the rate column's view cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanRateItemOpen() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 73726
            traceData(3) = 38
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Label showing the rate in read-only rows.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanRateItemLabel() As Label
            Dim ctl As Label = New Label()
            ctl.TemplateControl = Me
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = ""
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 73764
            traceData(3) = 51
            traceData(4) = False
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Closing literal for the rate view cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanRateItemClose() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 73815
            traceData(3) = 34
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' ItemTemplate callback for the rate column.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanRateItemTemplate(ByVal container As Control)
            Dim openLiteral As LiteralControl = BuildLoanRateItemOpen()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(openLiteral)
            Dim rateLabel As Label = BuildLoanRateItemLabel()
            parser.AddParsedSubObject(rateLabel)
            Dim closeLiteral As LiteralControl = BuildLoanRateItemClose()
            parser.AddParsedSubObject(closeLiteral)
        End Sub

        ''' <summary>
        ''' Opening literal for the rate edit cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanRateEditOpen() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 73916
            traceData(3) = 38
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' The rate editor is a combo box that submits the page as soon as its selection changes.
        ''' The server can then react before the row is saved.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanRateEditCombo() As RadComboBox
            Dim ctl As RadComboBox = New RadComboBox()
            DirectCast(ctl, Control).TemplateControl = Me
            DirectCast(ctl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctl, Control).ID = ""
            ctl.AutoPostBack = True
            ' MarkFirstMatch makes the combo highlight the first item that matches the text the
            ' user types.
            ctl.MarkFirstMatch = True
            ' The handler is attached inside the builder, so every combo created for an edited row
            ' raises cbRate_SelectedIndexChanged. The sender argument is the particular combo that
            ' changed.
            AddHandler ctl.SelectedIndexChanged, AddressOf cbRate_SelectedIndexChanged
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 73954
            traceData(3) = 203
            traceData(4) = False
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Closing literal for the rate edit cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanRateEditClose() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 74157
            traceData(3) = 34
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' EditItemTemplate callback for the rate column. It adds the auto-postback combo between
        ''' the two literals.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanRateEditTemplate(ByVal container As Control)
            Dim openLiteral As LiteralControl = BuildLoanRateEditOpen()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(openLiteral)
            Dim rateCombo As RadComboBox = BuildLoanRateEditCombo()
            parser.AddParsedSubObject(rateCombo)
            Dim closeLiteral As LiteralControl = BuildLoanRateEditClose()
            parser.AddParsedSubObject(closeLiteral)
        End Sub

        ''' <summary>
        ''' Rate column object. This one sets UniqueName before HeaderText; the order has no effect
        ''' on the result.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanRateColumn() As GridTemplateColumn
            Dim column As GridTemplateColumn = New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanRateItemTemplate), Nothing)
            column.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanRateEditTemplate), Nothing)
            DirectCast(column, GridColumn).UniqueName = ""
            DirectCast(column, GridColumn).HeaderText = ""
            Return column
        End Function

        ''' <summary>
        ''' Opening literal for the quantity column's view cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanQuantityItemOpen() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 74425
            traceData(3) = 38
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Label showing the quantity in read-only rows.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanQuantityItemLabel() As Label
            Dim ctl As Label = New Label()
            ctl.TemplateControl = Me
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = ""
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 74463
            traceData(3) = 56
            traceData(4) = False
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Closing literal for the quantity view cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanQuantityItemClose() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 74519
            traceData(3) = 34
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' ItemTemplate callback for the quantity column.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanQuantityItemTemplate(ByVal container As Control)
            Dim openLiteral As LiteralControl = BuildLoanQuantityItemOpen()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(openLiteral)
            Dim quantityLabel As Label = BuildLoanQuantityItemLabel()
            parser.AddParsedSubObject(quantityLabel)
            Dim closeLiteral As LiteralControl = BuildLoanQuantityItemClose()
            parser.AddParsedSubObject(closeLiteral)
        End Sub

        ''' <summary>
        ''' Opening literal for the quantity edit cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanQuantityEditOpen() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 74620
            traceData(3) = 38
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Quantity editor for the edited row. With AutoPostBack on, a text box submits when it
        ''' loses focus after its text has changed, not on every keystroke.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanQuantityEditTextBox() As TextBox
            Dim ctl As TextBox = New TextBox()
            ctl.TemplateControl = Me
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = ""
            ctl.AutoPostBack = True
            ' Each instance created by this builder raises tbloanerqty_TextChanged on that
            ' postback. Together with the rate combo's handler, this gives the page two points
            ' where edits post back before the row is saved.
            AddHandler ctl.TextChanged, AddressOf tbloanerqty_TextChanged
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 74658
            traceData(3) = 119
            traceData(4) = False
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Closing literal for the quantity edit cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanQuantityEditClose() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            ctl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 74777
            traceData(3) = 34
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' EditItemTemplate callback for the quantity column.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanQuantityEditTemplate(ByVal container As Control)
            Dim openLiteral As LiteralControl = BuildLoanQuantityEditOpen()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(openLiteral)
            Dim quantityBox As TextBox = BuildLoanQuantityEditTextBox()
            parser.AddParsedSubObject(quantityBox)
            Dim closeLiteral As LiteralControl = BuildLoanQuantityEditClose()
            parser.AddParsedSubObject(closeLiteral)
        End Sub

        ''' <summary>
        ''' Quantity column built from its view and edit templates.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanQuantityColumn() As GridTemplateColumn
            Dim column As GridTemplateColumn = New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanQuantityItemTemplate), Nothing)
            column.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanQuantityEditTemplate), Nothing)
            DirectCast(column, GridColumn).UniqueName = ""
            DirectCast(column, GridColumn).HeaderText = ""
            Return column
        End Function

        ''' <summary>
        ''' Plain bound column with no templates. It has no edit template, so its cell content comes
        ''' only from the bound data field.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanAmountColumn() As GridBoundColumn
            Dim column As GridBoundColumn = New GridBoundColumn()
            column.DataField = ""
            DirectCast(column, GridColumn).UniqueName = ""
            DirectCast(column, GridColumn).HeaderText = ""
            ' Declaring the DataType as Decimal tells the grid to treat this column's values as
            ' decimals rather than text.
            DirectCast(column, GridColumn).DataType = GetType(Decimal)
            ' DataFormatString is applied to the bound value when the cell text is rendered.
            column.DataFormatString = ""
            Return column
        End Function

        ''' <summary>
        ''' HeaderStyle callback for the delete column. It fixes the header cell at 16 pixels so the
        ''' column stays narrow around its image button.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanDeleteHeaderStyle(ByVal style As TableItemStyle)
            style.Width = New Unit(16.0R, UnitType.Pixel)
        End Sub

        ''' <summary>
        ''' Delete column that renders one image button per row. A click raises the grid's
        ''' ItemCommand carrying this column's CommandName, which reaches gridLoan_ItemCommand as
        ''' wired in BuildGridLoan.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanDeleteColumn() As GridButtonColumn
            Dim column As GridButtonColumn = New GridButtonColumn()
            column.CommandName = ""
            column.ImageUrl = ""
            DirectCast(column, GridColumn).UniqueName = ""
            column.ButtonType = GridButtonColumnType.ImageButton
            ' The column's existing HeaderStyle object is passed in and modified. Nothing is
            ' replaced, so other header style settings on the column are kept.
            BuildLoanDeleteHeaderStyle(DirectCast(column, GridColumn).HeaderStyle)
            Return column
        End Function

        ''' <summary>
        ''' Key column typed as Guid. Setting Display to False keeps the column in the grid's column
        ''' set but does not show it in the browser.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanIdColumn() As GridBoundColumn
            Dim column As GridBoundColumn = New GridBoundColumn()
            column.DataField = ""
            DirectCast(column, GridColumn).DataType = GetType(Guid)
            DirectCast(column, GridColumn).Display = False
            DirectCast(column, GridColumn).UniqueName = ""
            Return column
        End Function

        ''' <summary>
        ''' The Add order here sets the grid's left-to-right column order for all twelve columns.
        ''' The edit command column comes first, then three template columns, the two dates, notes,
        ''' rate, quantity, amount and delete, with the hidden id last. Reordering these calls
        ''' reorders the grid.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanColumns(ByVal columns As GridColumnCollection)
            Dim editColumn As GridEditCommandColumn = BuildLoanEditCommandColumn()
            ' DirectCast to GridColumn is an upcast that matches the parameter type of Add; no
            ' conversion happens.
            columns.Add(DirectCast(editColumn, GridColumn))
            Dim templateColumn1 As GridTemplateColumn = BuildLoanColumn1()
            columns.Add(DirectCast(templateColumn1, GridColumn))
            Dim templateColumn2 As GridTemplateColumn = BuildLoanColumn2()
            columns.Add(DirectCast(templateColumn2, GridColumn))
            Dim templateColumn3 As GridTemplateColumn = BuildLoanColumn3()
            columns.Add(DirectCast(templateColumn3, GridColumn))
            Dim dateColumn1 As GridTemplateColumn = BuildLoanDateColumn1()
            columns.Add(DirectCast(dateColumn1, GridColumn))
            Dim dateColumn2 As GridTemplateColumn = BuildLoanDateColumn2()
            columns.Add(DirectCast(dateColumn2, GridColumn))
            Dim notesColumn As GridTemplateColumn = BuildLoanNotesColumn()
            columns.Add(DirectCast(notesColumn, GridColumn))
            Dim rateColumn As GridTemplateColumn = BuildLoanRateColumn()
            columns.Add(DirectCast(rateColumn, GridColumn))
            Dim quantityColumn As GridTemplateColumn = BuildLoanQuantityColumn()
            columns.Add(DirectCast(quantityColumn, GridColumn))
            Dim amountColumn As GridBoundColumn = BuildLoanAmountColumn()
            columns.Add(DirectCast(amountColumn, GridColumn))
            Dim deleteColumn As GridButtonColumn = BuildLoanDeleteColumn()
            columns.Add(DirectCast(deleteColumn, GridColumn))
            Dim idColumn As GridBoundColumn = BuildLoanIdColumn()
            columns.Add(DirectCast(idColumn, GridColumn))
        End Sub

        ''' <summary>
        ''' Configures the master table view: its command row template, how rows are edited and
        ''' where the command row sits. It builds the columns last.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanMasterTableView(ByVal tableView As GridTableView)
            ' The command item template uses the non-bindable CompiledTemplateBuilder because the
            ' command row is not bound to a data item, unlike the per-row column templates.
            tableView.CommandItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanCommandItemTemplate))
            ' With RetrieveAllDataFields off, the grid does not retrieve every field of the data
            ' source for its items.
            tableView.RetrieveAllDataFields = False
            ' InPlace editing swaps each column's ItemTemplate for its EditItemTemplate inside the
            ' edited row itself, instead of opening a separate edit form.
            tableView.EditMode = GridEditMode.InPlace
            ' Places the command row, built from BuildLoanCommandItemTemplate, below the data
            ' rows.
            tableView.CommandItemDisplay = GridCommandItemDisplay.Bottom
            BuildLoanEditFormSettings(tableView.EditFormSettings)
            BuildLoanColumns(tableView.Columns)
        End Sub

        ''' <summary>
        ''' Creates the loan grid and stores it in the gridLoan field before any further setup. Code
        ''' that reaches the grid through the field therefore sees this same instance.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildGridLoan() As RadGrid
            Dim ctl As RadGrid = New RadGrid()
            gridLoan = ctl
            DirectCast(ctl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctl, Control).ID = ""
            ' With AutoGenerateColumns off, the grid shows only the columns added in
            ' BuildLoanColumns and adds none from the data source's fields.
            ctl.AutoGenerateColumns = False
            BuildLoanClientSettings(ctl.ClientSettings)
            BuildLoanMasterTableView(ctl.MasterTableView)
            ' Five grid events are wired here. NeedDataSource is raised when the grid needs data
            ' for binding, InsertCommand on an insert request, and ItemCommand for button commands
            ' such as delete. ItemCreated runs as each item is created on every request, while
            ' ItemDataBound runs only when an item is bound to data.
            AddHandler ctl.ItemCommand, AddressOf gridLoan_ItemCommand
            AddHandler ctl.ItemDataBound, AddressOf gridLoan_ItemDataBound
            AddHandler ctl.NeedDataSource, AddressOf gridLoan_NeedDataSource
            AddHandler ctl.InsertCommand, AddressOf gridLoan_InsertCommand
            AddHandler ctl.ItemCreated, AddressOf gridLoan_ItemCreated
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 67865
            traceData(3) = 7835
            traceData(4) = False
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Literal placed after the grid inside the page view, closing the markup around it.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPv8Literal3() As LiteralControl
            Dim ctl As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 75700
            traceData(3) = 14
            traceData(4) = True
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function

        ''' <summary>
        ''' Builds the page view that holds the loan grid. The pv8 field is assigned before the
        ''' children are added, and the children are two literals, the grid, then a final literal,
        ''' rendered in that order.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPv8() As RadPageView
            Dim ctl As RadPageView = New RadPageView()
            pv8 = ctl
            DirectCast(ctl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctl, Control).ID = ""
            Dim literal1 As LiteralControl = BuildPv8Literal1()
            ' Children go through IParserAccessor, just as the template callbacks add cell
            ' content.
            Dim parser As IParserAccessor = ctl
            parser.AddParsedSubObject(literal1)
            Dim literal2 As LiteralControl = BuildPv8Literal2()
            parser.AddParsedSubObject(literal2)
            ' BuildGridLoan is called here, so the gridLoan field and all the grid's event
            ' handlers are set up only when this page view is built.
            Dim grid As RadGrid = BuildGridLoan()
            parser.AddParsedSubObject(grid)
            Dim literal3 As LiteralControl = BuildPv8Literal3()
            parser.AddParsedSubObject(literal3)
            ' Trace data for the page view itself is recorded after its children are added, unlike
            ' the per-control builders, which record it immediately after configuring the control.
            Dim traceData(4) As Object
            traceData(0) = ctl
            traceData(2) = 67769
            traceData(3) = 7967
            traceData(4) = False
            Me.SetPageInspectorTraceData(traceData)
            Return ctl
        End Function
    End Class
End Namespace
