Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
    Partial Public Class workorderedit_aspx
        Inherits WorkorderEdit

        ''' <summary>
        ''' Creates the closing literal of the expense edit template. Controls built while a grid
        ''' template is being instantiated set TemplateControl to this page because their parent is
        ''' a grid item, not the page. Controls added straight into the page tree, such as
        ''' BuildPv7Literal3, skip that step. The literal is then handed to the page inspector trace
        ''' helper and returned.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildExpenseEditLiteral2() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            literal.TemplateControl = Me
            ' Every trace array in this class has the same five-slot layout. Slot 0 holds the new
            ' control, slot 1 stays Nothing, and slots 2 and 3 hold fixed integers. Slot 4 is True
            ' for each literal and False for every other control built here.
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 65912
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Builds the edit-mode cell of the third expense template column. The grid calls this each
        ''' time an item's edit template is instantiated, so every row in edit gets its own literal,
        ''' text box and closing literal. AddParsedSubObject appends, so the call order here is the
        ''' render order.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildExpenseEditTemplate(ByVal container As Control)
            Dim literal As LiteralControl = BuildExpenseEditLiteral1()
            ' Every Control implements IParserAccessor, so the cast always succeeds and gives
            ' access to AddParsedSubObject, which adds each child to the container's control
            ' collection.
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
            Dim textBox As TextBox = BuildExpenseEditTextBox()
            parser.AddParsedSubObject(textBox)
            Dim closingLiteral As LiteralControl = BuildExpenseEditLiteral2()
            parser.AddParsedSubObject(closingLiteral)
        End Sub

        ''' <summary>
        ''' Third expense template column. Display cells come from BuildTextColumnItemTemplate and
        ''' edit cells from BuildExpenseEditTemplate. Nothing is passed as the extract method, so
        ''' the template builder pulls no values back out of the edited controls, and edited values
        ''' have to be read from the controls directly.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildExpenseTemplateColumn3() As GridTemplateColumn
            Dim column As GridTemplateColumn = New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildTextColumnItemTemplate), Nothing)
            column.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildExpenseEditTemplate), Nothing)
            column.HeaderText = ""
            column.UniqueName = ""
            Return column
        End Function

        ''' <summary>
        ''' First of three decimal bound columns; it is added sixth in BuildExpenseColumns. DataType
        ''' Decimal makes the grid treat the field as a number rather than text when it applies
        ''' DataFormatString and builds filters.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildExpenseDecimalColumn1() As GridBoundColumn
            Dim column As GridBoundColumn = New GridBoundColumn()
            column.DataField = ""
            column.UniqueName = ""
            column.HeaderText = ""
            column.DataType = GetType(Decimal)
            column.DataFormatString = ""
            Return column
        End Function

        ''' <summary>
        ''' Configured exactly like BuildExpenseDecimalColumn1; it is added seventh in
        ''' BuildExpenseColumns.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildExpenseDecimalColumn2() As GridBoundColumn
            Dim column As GridBoundColumn = New GridBoundColumn()
            column.DataField = ""
            column.UniqueName = ""
            column.HeaderText = ""
            column.DataType = GetType(Decimal)
            column.DataFormatString = ""
            Return column
        End Function

        ''' <summary>
        ''' Configured exactly like BuildExpenseDecimalColumn1; it is added eighth in
        ''' BuildExpenseColumns.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildExpenseDecimalColumn3() As GridBoundColumn
            Dim column As GridBoundColumn = New GridBoundColumn()
            column.DataField = ""
            column.UniqueName = ""
            column.HeaderText = ""
            column.DataType = GetType(Decimal)
            column.DataFormatString = ""
            Return column
        End Function

        ''' <summary>
        ''' Shows a Boolean field as a checkbox that is read-only in normal rows and editable once
        ''' the row enters in-place edit.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildExpenseCheckBoxColumn1() As GridCheckBoxColumn
            Dim column As GridCheckBoxColumn = New GridCheckBoxColumn()
            column.DataField = ""
            column.UniqueName = ""
            column.HeaderText = ""
            Return column
        End Function

        ''' <summary>
        ''' Same setup as BuildExpenseCheckBoxColumn1; it sits directly after it in column order.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildExpenseCheckBoxColumn2() As GridCheckBoxColumn
            Dim column As GridCheckBoxColumn = New GridCheckBoxColumn()
            column.DataField = ""
            column.UniqueName = ""
            column.HeaderText = ""
            Return column
        End Function

        ''' <summary>
        ''' Fixes the header cell at 16 pixels so the image-button column stays as narrow as its
        ''' icon. It changes the passed HeaderStyle object in place and returns nothing.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub SetExpenseButtonHeaderStyle(ByVal style As TableItemStyle)
            style.Width = New Unit(16.0R, UnitType.Pixel)
        End Sub

        ''' <summary>
        ''' Image button column. A click posts back and raises the grid's ItemCommand with this
        ''' CommandName, which gridExpense_ItemCommand receives because BuildGridExpense wires that
        ''' handler.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildExpenseButtonColumn() As GridButtonColumn
            Dim column As GridButtonColumn = New GridButtonColumn()
            column.CommandName = ""
            column.ImageUrl = ""
            column.UniqueName = ""
            ' ImageButton makes the column render ImageUrl as a clickable image instead of a text
            ' link or push button.
            column.ButtonType = GridButtonColumnType.ImageButton
            SetExpenseButtonHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        ''' <summary>
        ''' Hidden Guid column, added last. Display False keeps the column in the rendered grid but
        ''' hidden in the browser, unlike Visible False, so each row's Guid value is still present
        ''' for code that reads the row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildExpenseGuidColumn() As GridBoundColumn
            Dim column As GridBoundColumn = New GridBoundColumn()
            column.DataField = ""
            column.DataType = GetType(System.Guid)
            column.Display = False
            column.UniqueName = ""
            Return column
        End Function

        ''' <summary>
        ''' The grid shows columns in the order they are added: twelve in all, from the edit command
        ''' column on the left to the hidden Guid column on the right. Inserting or moving a call
        ''' here shifts the column indexes as well as the visual order.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildExpenseColumns(ByVal columns As GridColumnCollection)
            Dim editColumn As GridEditCommandColumn = BuildExpenseEditCommandColumn()
            columns.Add(editColumn)
            Dim templateColumn1 As GridTemplateColumn = BuildExpenseTemplateColumn1()
            columns.Add(templateColumn1)
            Dim templateColumn2 As GridTemplateColumn = BuildExpenseTemplateColumn2()
            columns.Add(templateColumn2)
            Dim boundColumn As GridBoundColumn = BuildExpenseBoundColumn()
            columns.Add(boundColumn)
            Dim templateColumn3 As GridTemplateColumn = BuildExpenseTemplateColumn3()
            columns.Add(templateColumn3)
            Dim decimalColumn1 As GridBoundColumn = BuildExpenseDecimalColumn1()
            columns.Add(decimalColumn1)
            Dim decimalColumn2 As GridBoundColumn = BuildExpenseDecimalColumn2()
            columns.Add(decimalColumn2)
            Dim decimalColumn3 As GridBoundColumn = BuildExpenseDecimalColumn3()
            columns.Add(decimalColumn3)
            Dim checkBoxColumn1 As GridCheckBoxColumn = BuildExpenseCheckBoxColumn1()
            columns.Add(checkBoxColumn1)
            Dim checkBoxColumn2 As GridCheckBoxColumn = BuildExpenseCheckBoxColumn2()
            columns.Add(checkBoxColumn2)
            Dim buttonColumn As GridButtonColumn = BuildExpenseButtonColumn()
            columns.Add(buttonColumn)
            Dim guidColumn As GridBoundColumn = BuildExpenseGuidColumn()
            columns.Add(guidColumn)
        End Sub

        ''' <summary>
        ''' Configures the expense master table view. The command bar uses CompiledTemplateBuilder
        ''' rather than the bindable builder because it has no bound fields to extract. The columns
        ''' are added last, after the view-level settings.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildExpenseTableView(ByVal tableView As GridTableView)
            tableView.CommandItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildExpenseCommandItemTemplate))
            ' With False, the grid keeps only the data fields its columns reference, instead of
            ' every field in the data source.
            tableView.RetrieveAllDataFields = False
            ' InPlace edit renders each column's EditItemTemplate inside the edited row itself
            ' instead of opening a separate edit form below it.
            tableView.EditMode = GridEditMode.InPlace
            ' Places the command item template below the data rows.
            tableView.CommandItemDisplay = GridCommandItemDisplay.Bottom
            BuildExpenseEditFormSettings(tableView.EditFormSettings)
            BuildExpenseColumns(tableView.Columns)
        End Sub

        ''' <summary>
        ''' Builds the expense grid and stores it in gridExpense before configuring it, so the field
        ''' points at this exact instance that the handlers and other page code work with.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildGridExpense() As RadGrid
            Dim grid As RadGrid = New RadGrid()
            gridExpense = grid
            ' The stylesheet skin is applied before any property is set, so the explicit settings
            ' below override skin values rather than being overwritten by them.
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = ""
            ' Turning off auto-generation means only the twelve columns from BuildExpenseColumns
            ' appear. Fields in the data source that they do not name are not shown.
            grid.AutoGenerateColumns = False
            BuildExpenseClientSettings(grid.ClientSettings)
            BuildExpenseTableView(grid.MasterTableView)
            ' gridExpense_ItemCommand receives button commands from rows and the command bar,
            ' gridExpense_ItemDataBound runs once per item as it binds, and
            ' gridExpense_NeedDataSource supplies the data whenever the grid needs to rebind.
            AddHandler grid.ItemCommand, AddressOf gridExpense_ItemCommand
            AddHandler grid.ItemDataBound, AddressOf gridExpense_ItemDataBound
            AddHandler grid.NeedDataSource, AddressOf gridExpense_NeedDataSource
            Dim traceData(4) As Object
            traceData(0) = grid
            traceData(2) = 62044
            traceData(3) = 5675
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return grid
        End Function

        ''' <summary>
        ''' Closing literal of the expense page view. It is a direct child of the page view, not of
        ''' a template, so it does not set TemplateControl.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPv7Literal3() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 67719
            traceData(3) = 14
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Builds the page view that hosts the expense grid and stores it in pv7. Its children are
        ''' two literals, the grid and a final literal, appended in that order, which is also their
        ''' render order.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPv7() As RadPageView
            Dim pageView As RadPageView = New RadPageView()
            pv7 = pageView
            pageView.ApplyStyleSheetSkin(Me)
            pageView.ID = ""
            Dim literal1 As LiteralControl = BuildPv7Literal1()
            Dim parser As IParserAccessor = pageView
            parser.AddParsedSubObject(literal1)
            Dim literal2 As LiteralControl = BuildPv7Literal2()
            parser.AddParsedSubObject(literal2)
            ' BuildGridExpense also assigns gridExpense, so that field is only set once this page
            ' view is being built.
            Dim grid As RadGrid = BuildGridExpense()
            parser.AddParsedSubObject(grid)
            Dim literal3 As LiteralControl = BuildPv7Literal3()
            parser.AddParsedSubObject(literal3)
            Dim traceData(4) As Object
            traceData(0) = pageView
            traceData(2) = 61947
            traceData(3) = 5808
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return pageView
        End Function

        ''' <summary>
        ''' Stops users from dragging column borders to resize the loan grid's columns in the
        ''' browser.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanResizing(ByVal resizing As GridResizing)
            resizing.AllowColumnResize = False
        End Sub

        ''' <summary>
        ''' The only client setting changed for the loan grid is resizing; all other client settings
        ''' keep their defaults.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanClientSettings(ByVal settings As GridClientSettings)
            BuildLoanResizing(settings.Resizing)
        End Sub

        ''' <summary>
        ''' Opening literal of the loan command bar, placed before the link button.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanCommandLiteral1() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 68517
            traceData(3) = 30
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Text content of the loan command link button. It is added as the button's child rather
        ''' than as a sibling, so it renders inside the link.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanCommandLinkLiteral() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 68673
            traceData(3) = 77
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Link button in the loan command bar. Its DataBinding handler runs every time the command
        ''' item binds, so its visibility is recomputed on each bind instead of staying at one fixed
        ''' value.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanCommandLinkButton() As LinkButton
            Dim button As LinkButton = New LinkButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = ""
            button.CommandName = ""
            Dim literal As LiteralControl = BuildLoanCommandLinkLiteral()
            Dim parser As IParserAccessor = button
            parser.AddParsedSubObject(literal)
            AddHandler button.DataBinding, AddressOf __DataBinding__control614
            Dim traceData(4) As Object
            traceData(0) = button
            traceData(2) = 68547
            traceData(3) = 220
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return button
        End Function

        ''' <summary>
        ''' Hides the loan command link button while the loan grid has an insert item open.
        ''' DirectCast throws InvalidCastException unless the button's BindingContainer is a
        ''' GridItem, and gridLoan must already refer to the loan grid when binding happens.
        ''' </summary>
        Public Sub __DataBinding__control614(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim button As LinkButton = CType(sender, LinkButton)
            Dim container As GridItem = DirectCast(button.BindingContainer, GridItem)
            ' Example: while a new row is being inserted, IsItemInserted is True, so Visible
            ' becomes False. After the insert ends and the grid rebinds, it is False again and the
            ' button shows.
            button.Visible = Not gridLoan.MasterTableView.IsItemInserted
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildLoanCommandLiteral2() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 68767
            traceData(3) = 26
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Command bar for the loan grid: opening literal, link button, closing literal, rendered
        ''' in the order they are appended.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanCommandItemTemplate(ByVal container As Control)
            Dim literal As LiteralControl = BuildLoanCommandLiteral1()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
            Dim button As LinkButton = BuildLoanCommandLinkButton()
            parser.AddParsedSubObject(button)
            Dim closingLiteral As LiteralControl = BuildLoanCommandLiteral2()
            parser.AddParsedSubObject(closingLiteral)
        End Sub

        ''' <summary>
        ''' Applies to the edit form's EditColumn the same URLs, texts and ImageButton type that
        ''' BuildLoanEditCommandColumn gives the visible column. Unlike that column, it gets no
        ''' 16-pixel header width. A change to one of these button settings has to be made in both
        ''' places to keep them matching.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanEditFormColumn(ByVal column As GridEditCommandColumn)
            column.UniqueName = ""
            column.CancelImageUrl = ""
            column.CancelText = ""
            column.EditImageUrl = ""
            column.EditText = ""
            column.UpdateImageUrl = ""
            column.UpdateText = ""
            column.InsertText = ""
            column.InsertImageUrl = ""
            column.ButtonType = GridButtonColumnType.ImageButton
        End Sub

        ''' <summary>
        ''' Edit form settings for the loan grid; only the edit column is configured.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanEditFormSettings(ByVal settings As GridEditFormSettings)
            BuildLoanEditFormColumn(settings.EditColumn)
        End Sub

        ''' <summary>
        ''' Keeps the loan edit command column's header at 16 pixels, matching the expense button
        ''' column.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub SetLoanEditColumnHeaderStyle(ByVal style As TableItemStyle)
            style.Width = New Unit(16.0R, UnitType.Pixel)
        End Sub

        ''' <summary>
        ''' Edit command column for the loan grid. With ImageButton, the edit, update, cancel and
        ''' insert actions show as images from the matching ImageUrl properties.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanEditCommandColumn() As GridEditCommandColumn
            Dim column As GridEditCommandColumn = New GridEditCommandColumn()
            column.UniqueName = ""
            column.CancelImageUrl = ""
            column.CancelText = ""
            column.EditImageUrl = ""
            column.EditText = ""
            column.UpdateImageUrl = ""
            column.UpdateText = ""
            column.InsertText = ""
            column.InsertImageUrl = ""
            column.ButtonType = GridButtonColumnType.ImageButton
            SetLoanEditColumnHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        ''' <summary>
        ''' Opening literal of the display cell in the first loan template column.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn1ItemLiteral1() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 70012
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Label that shows the first loan column's value in normal, non-edit rows.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn1Label() As Label
            Dim label As Label = New Label()
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = ""
            Dim traceData(4) As Object
            traceData(0) = label
            traceData(2) = 70050
            traceData(3) = 51
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return label
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn1ItemLiteral2() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 70101
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Display cell of loan column 1: literal, label, literal. The grid runs it for each item
        ''' it renders outside edit mode.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanColumn1ItemTemplate(ByVal container As Control)
            Dim literal As LiteralControl = BuildLoanColumn1ItemLiteral1()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
            Dim label As Label = BuildLoanColumn1Label()
            parser.AddParsedSubObject(label)
            Dim closingLiteral As LiteralControl = BuildLoanColumn1ItemLiteral2()
            parser.AddParsedSubObject(closingLiteral)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn1EditLiteral1() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 70202
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Combo box used to edit loan column 1. With MarkFirstMatch on, the control highlights and
        ''' completes the first item whose text matches what the user has typed.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn1ComboBox() As RadComboBox
            Dim comboBox As RadComboBox = New RadComboBox()
            comboBox.TemplateControl = Me
            comboBox.ApplyStyleSheetSkin(Me)
            comboBox.ID = ""
            comboBox.MarkFirstMatch = True
            Dim traceData(4) As Object
            traceData(0) = comboBox
            traceData(2) = 70240
            traceData(3) = 130
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return comboBox
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn1EditLiteral2() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 70370
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Edit cell of loan column 1: literal, combo box, literal, appended in render order each
        ''' time a row enters edit.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanColumn1EditTemplate(ByVal container As Control)
            Dim literal As LiteralControl = BuildLoanColumn1EditLiteral1()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
            Dim comboBox As RadComboBox = BuildLoanColumn1ComboBox()
            parser.AddParsedSubObject(comboBox)
            Dim closingLiteral As LiteralControl = BuildLoanColumn1EditLiteral2()
            parser.AddParsedSubObject(closingLiteral)
        End Sub

        ''' <summary>
        ''' First loan template column: a label in normal rows and a combo box in edit rows. Nothing
        ''' is passed as the extract method, so the combo box's selection is not collected back into
        ''' the item's values by the template builder.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn1() As GridTemplateColumn
            Dim column As GridTemplateColumn = New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanColumn1ItemTemplate), Nothing)
            column.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanColumn1EditTemplate), Nothing)
            column.UniqueName = ""
            column.HeaderText = ""
            Return column
        End Function

        ''' <summary>
        ''' Opening literal of the display cell in the second loan template column.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn2ItemLiteral1() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 70634
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Label that shows the second loan column's value in normal rows.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn2Label() As Label
            Dim label As Label = New Label()
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = ""
            Dim traceData(4) As Object
            traceData(0) = label
            traceData(2) = 70672
            traceData(3) = 50
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return label
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn2ItemLiteral2() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 70722
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Display cell of loan column 2, laid out like column 1: literal, label, literal.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanColumn2ItemTemplate(ByVal container As Control)
            Dim literal As LiteralControl = BuildLoanColumn2ItemLiteral1()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
            Dim label As Label = BuildLoanColumn2Label()
            parser.AddParsedSubObject(label)
            Dim closingLiteral As LiteralControl = BuildLoanColumn2ItemLiteral2()
            parser.AddParsedSubObject(closingLiteral)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn2EditLiteral1() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 70823
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Combo box used to edit loan column 2. It is set up like the column 1 combo box, with
        ''' MarkFirstMatch on.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn2ComboBox() As RadComboBox
            Dim comboBox As RadComboBox = New RadComboBox()
            comboBox.TemplateControl = Me
            comboBox.ApplyStyleSheetSkin(Me)
            comboBox.ID = ""
            comboBox.MarkFirstMatch = True
            Dim traceData(4) As Object
            traceData(0) = comboBox
            traceData(2) = 70861
            traceData(3) = 129
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return comboBox
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn2EditLiteral2() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 70990
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Edit cell of loan column 2: literal, combo box, literal.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanColumn2EditTemplate(ByVal container As Control)
            Dim literal As LiteralControl = BuildLoanColumn2EditLiteral1()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
            Dim comboBox As RadComboBox = BuildLoanColumn2ComboBox()
            parser.AddParsedSubObject(comboBox)
            Dim closingLiteral As LiteralControl = BuildLoanColumn2EditLiteral2()
            parser.AddParsedSubObject(closingLiteral)
        End Sub

        ''' <summary>
        ''' Second loan template column. It follows the same label-then-combo-box pattern as column
        ''' 1 and also extracts no values through its template builder.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn2() As GridTemplateColumn
            Dim column As GridTemplateColumn = New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanColumn2ItemTemplate), Nothing)
            column.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanColumn2EditTemplate), Nothing)
            column.UniqueName = ""
            column.HeaderText = ""
            Return column
        End Function

        ''' <summary>
        ''' Opening literal of the display cell in the third loan template column.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn3ItemLiteral1() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 71250
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Label that shows the third loan column's value in normal rows.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn3Label() As Label
            Dim label As Label = New Label()
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = ""
            Dim traceData(4) As Object
            traceData(0) = label
            traceData(2) = 71288
            traceData(3) = 50
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return label
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn3ItemLiteral2() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 71338
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Display cell of loan column 3: literal, label, literal.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanColumn3ItemTemplate(ByVal container As Control)
            Dim literal As LiteralControl = BuildLoanColumn3ItemLiteral1()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
            Dim label As Label = BuildLoanColumn3Label()
            parser.AddParsedSubObject(label)
            Dim closingLiteral As LiteralControl = BuildLoanColumn3ItemLiteral2()
            parser.AddParsedSubObject(closingLiteral)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn3EditLiteral1() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 71439
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Date-time picker used to edit loan column 3. It sets no range or format here, so those
        ''' come from the control's defaults or the skin applied just before.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn3DateTimePicker() As RadDateTimePicker
            Dim picker As RadDateTimePicker = New RadDateTimePicker()
            picker.TemplateControl = Me
            picker.ApplyStyleSheetSkin(Me)
            picker.ID = ""
            Dim traceData(4) As Object
            traceData(0) = picker
            traceData(2) = 71477
            traceData(3) = 120
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return picker
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn3EditLiteral2() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 71597
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Edit cell of loan column 3: literal, date-time picker, literal, appended in render
        ''' order.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildLoanColumn3EditTemplate(ByVal container As Control)
            Dim literal As LiteralControl = BuildLoanColumn3EditLiteral1()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
            Dim picker As RadDateTimePicker = BuildLoanColumn3DateTimePicker()
            parser.AddParsedSubObject(picker)
            Dim closingLiteral As LiteralControl = BuildLoanColumn3EditLiteral2()
            parser.AddParsedSubObject(closingLiteral)
        End Sub

        ''' <summary>
        ''' Third loan template column: a label for display and a date-time picker for editing. As
        ''' with the other loan columns, the extract method is Nothing.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLoanColumn3() As GridTemplateColumn
            Dim column As GridTemplateColumn = New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanColumn3ItemTemplate), Nothing)
            column.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoanColumn3EditTemplate), Nothing)
            column.HeaderText = ""
            column.UniqueName = ""
            Return column
        End Function

    End Class
End Namespace
