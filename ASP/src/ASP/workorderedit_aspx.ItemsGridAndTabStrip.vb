Option Strict On
Option Explicit On

Namespace ASP
Partial Public Class workorderedit_aspx
    Inherits WorkorderEdit

    ''' <summary>
    ''' Builds a template column whose row content comes from BuildColumn4ItemTemplate in display
    ''' mode and BuildColumn4EditTemplate in edit mode, so changing either of those methods also
    ''' changes what this column renders.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildColumn7() As Global.Telerik.Web.UI.GridTemplateColumn
        Dim column As New Global.Telerik.Web.UI.GridTemplateColumn()
        ' Nothing is passed as the extract-values delegate, so the builder collects no two-way
        ' bound values from the edit template; other code has to read any edited value from the
        ' row's controls.
        column.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildColumn4ItemTemplate), Nothing)
        column.EditItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildColumn4EditTemplate), Nothing)
        ' UniqueName and HeaderText get the same argument, 90263, and grid code that looks this
        ' column up by unique name must use that same value.
        column.UniqueName = Global.A.M.A(90263)
        column.HeaderText = Global.A.M.A(90263)
        Return column
    End Function

    ''' <summary>
    ''' Creates the first piece of static markup for column 8's display template, which is placed
    ''' before the label.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildColumn8ItemLiteral1() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(44096))
        literal.TemplateControl = Me
        ' The five-slot array holds the control in slot 0 and three values in slots 2 to 4, and
        ' slot 1 stays Nothing. Slot 4 is True for every literal and False for every other control
        ' built here. The array goes to the page inspector hook and does not change what renders.
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = literal
        traceData(2) = 22612
        traceData(3) = 30
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Creates the label that sits between the two literals in column 8's display template. It has
    ''' an ID but no page field, so code that fills it must find it by ID inside the row that owns
    ''' it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildColumn8ItemLabel() As System.Web.UI.WebControls.Label
        Dim label As New System.Web.UI.WebControls.Label()
        label.TemplateControl = Me
        label.ApplyStyleSheetSkin(Me)
        ' A new label is made for each row, so this ID repeats across rows, and only the row
        ' container that holds each copy tells them apart.
        label.ID = Global.A.M.A(83721)
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = label
        traceData(2) = 22642
        traceData(3) = 54
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return label
    End Function

    ''' <summary>
    ''' Static markup that closes column 8's display template; it takes the same argument, 44157, as
    ''' the closing literal of the edit template.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildColumn8ItemLiteral2() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(44157))
        literal.TemplateControl = Me
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = literal
        traceData(2) = 22696
        traceData(3) = 26
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Fills one row's cell in display mode. The three controls are added as literal, label,
    ''' literal, and that order is the order they render, so reordering the calls reorders the
    ''' markup.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildColumn8ItemTemplate(ByVal container As System.Web.UI.Control)
        Dim literal1 As System.Web.UI.LiteralControl = BuildColumn8ItemLiteral1()
        ' The container is used through IParserAccessor so that the controls are added the way
        ' parsed markup children are, not through Controls.Add.
        Dim accessor As System.Web.UI.IParserAccessor = container
        accessor.AddParsedSubObject(literal1)
        Dim label As System.Web.UI.WebControls.Label = BuildColumn8ItemLabel()
        accessor.AddParsedSubObject(label)
        Dim literal2 As System.Web.UI.LiteralControl = BuildColumn8ItemLiteral2()
        accessor.AddParsedSubObject(literal2)
    End Sub

    ''' <summary>
    ''' Opening markup for column 8's edit template. It uses argument 44096, like the display
    ''' template's opening literal, so both modes share the same surrounding markup.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildColumn8EditLiteral1() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(44096))
        literal.TemplateControl = Me
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = literal
        traceData(2) = 22781
        traceData(3) = 30
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Creates the date-time picker shown when a row of column 8 is in edit mode. Like the display
    ''' label, it has an ID but no page field, so its value is reached by ID within the edited row.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildColumn8EditDatePicker() As Global.Telerik.Web.UI.RadDateTimePicker
        Dim picker As New Global.Telerik.Web.UI.RadDateTimePicker()
        picker.TemplateControl = Me
        picker.ApplyStyleSheetSkin(Me)
        picker.ID = Global.A.M.A(83535)
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = picker
        traceData(2) = 22811
        traceData(3) = 116
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return picker
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildColumn8EditLiteral2() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(44157))
        literal.TemplateControl = Me
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = literal
        traceData(2) = 22927
        traceData(3) = 26
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Fills one row's cell in edit mode with the same literal, control, literal layout as the
    ''' display template, with the date-time picker in place of the label.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildColumn8EditTemplate(ByVal container As System.Web.UI.Control)
        Dim literal1 As System.Web.UI.LiteralControl = BuildColumn8EditLiteral1()
        Dim accessor As System.Web.UI.IParserAccessor = container
        accessor.AddParsedSubObject(literal1)
        Dim picker As Global.Telerik.Web.UI.RadDateTimePicker = BuildColumn8EditDatePicker()
        accessor.AddParsedSubObject(picker)
        Dim literal2 As System.Web.UI.LiteralControl = BuildColumn8EditLiteral2()
        accessor.AddParsedSubObject(literal2)
    End Sub

    ''' <summary>
    ''' Column 8 pairs a display label with an editable picker, and the grid switches between the
    ''' two templates when a row enters or leaves in-place edit mode.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildColumn8() As Global.Telerik.Web.UI.GridTemplateColumn
        Dim column As New Global.Telerik.Web.UI.GridTemplateColumn()
        column.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildColumn8ItemTemplate), Nothing)
        ' As with column 7, no extract-values delegate is given, so the picker's value is not
        ' collected automatically on update.
        column.EditItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildColumn8EditTemplate), Nothing)
        column.HeaderText = Global.A.M.A(90284)
        column.UniqueName = Global.A.M.A(90284)
        Return column
    End Function

    ''' <summary>
    ''' A check box column bound to one data field. DataField, UniqueName and HeaderText all use
    ''' argument 83763, so the same value names the bound field, the column key and the header.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildColumn9() As Global.Telerik.Web.UI.GridCheckBoxColumn
        Dim column As New Global.Telerik.Web.UI.GridCheckBoxColumn()
        column.DataField = Global.A.M.A(83763)
        column.UniqueName = Global.A.M.A(83763)
        column.HeaderText = Global.A.M.A(83763)
        Return column
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildColumn10HeaderStyle(ByVal style As System.Web.UI.WebControls.TableItemStyle)
        style.Width = New System.Web.UI.WebControls.Unit(16.0, System.Web.UI.WebControls.UnitType.Pixel)
    End Sub

    ''' <summary>
    ''' An image button column whose clicks raise the grid's ItemCommand with the command name
    ''' below; BuildGridWorkorderItems wires gridWorkorderItems_ItemCommand to receive it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildColumn10() As Global.Telerik.Web.UI.GridButtonColumn
        Dim column As New Global.Telerik.Web.UI.GridButtonColumn()
        column.CommandName = Global.A.M.A(1583)
        column.ImageUrl = Global.A.M.A(48000)
        column.UniqueName = Global.A.M.A(8960)
        column.ButtonType = Global.Telerik.Web.UI.GridButtonColumnType.ImageButton
        ' The header cell is fixed at 16 pixels so that the column stays about as narrow as its
        ' image button.
        BuildColumn10HeaderStyle(column.HeaderStyle)
        Return column
    End Function

    ''' <summary>
    ''' A Guid column bound to one data field and kept out of sight.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildColumn11() As Global.Telerik.Web.UI.GridBoundColumn
        Dim column As New Global.Telerik.Web.UI.GridBoundColumn()
        column.DataField = Global.A.M.A(45145)
        column.DataType = GetType(System.Guid)
        ' Display False hides the column in the browser while it is still bound and rendered, so
        ' the row's Guid value stays available to server code. Setting Visible False instead would
        ' stop the column from rendering at all.
        column.Display = False
        column.UniqueName = Global.A.M.A(45145)
        Return column
    End Function

    ''' <summary>
    ''' Adds the eleven columns in display order, left to right. The first six come from
    ''' BuildButtonColumn, BuildEditCommandColumn, BuildTemplateColumn1, BuildBoundColumn,
    ''' BuildTemplateColumn2 and BuildTemplateColumn3, and the other five are built above. Code that
    ''' reads cells by position depends on this order.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildItemsGridColumns(ByVal columns As Global.Telerik.Web.UI.GridColumnCollection)
        Dim column1 As Global.Telerik.Web.UI.GridButtonColumn = BuildButtonColumn()
        columns.Add(column1)
        Dim column2 As Global.Telerik.Web.UI.GridEditCommandColumn = BuildEditCommandColumn()
        columns.Add(column2)
        Dim column3 As Global.Telerik.Web.UI.GridTemplateColumn = BuildTemplateColumn1()
        columns.Add(column3)
        Dim column4 As Global.Telerik.Web.UI.GridBoundColumn = BuildBoundColumn()
        columns.Add(column4)
        Dim column5 As Global.Telerik.Web.UI.GridTemplateColumn = BuildTemplateColumn2()
        columns.Add(column5)
        Dim column6 As Global.Telerik.Web.UI.GridTemplateColumn = BuildTemplateColumn3()
        columns.Add(column6)
        Dim column7 As Global.Telerik.Web.UI.GridTemplateColumn = BuildColumn7()
        columns.Add(column7)
        Dim column8 As Global.Telerik.Web.UI.GridTemplateColumn = BuildColumn8()
        columns.Add(column8)
        Dim column9 As Global.Telerik.Web.UI.GridCheckBoxColumn = BuildColumn9()
        columns.Add(column9)
        Dim column10 As Global.Telerik.Web.UI.GridButtonColumn = BuildColumn10()
        columns.Add(column10)
        Dim column11 As Global.Telerik.Web.UI.GridBoundColumn = BuildColumn11()
        columns.Add(column11)
    End Sub

    ''' <summary>
    ''' Sets up the edit command column so that its edit, update, insert and cancel actions show as
    ''' images only: each text is an empty string and each action gets an image URL instead.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildItemsGridEditColumn(ByVal column As Global.Telerik.Web.UI.GridEditCommandColumn)
        column.UniqueName = Global.A.M.A(74257)
        column.CancelImageUrl = Global.A.M.A(49319)
        column.CancelText = ""
        column.EditImageUrl = Global.A.M.A(49366)
        column.EditText = ""
        column.UpdateImageUrl = Global.A.M.A(49409)
        column.UpdateText = ""
        column.InsertText = ""
        ' Insert uses the same image argument, 49409, as Update, so both actions show the same
        ' image.
        column.InsertImageUrl = Global.A.M.A(49409)
        column.ButtonType = Global.Telerik.Web.UI.GridButtonColumnType.ImageButton
    End Sub

    ''' <summary>
    ''' Applies the image-only edit command settings to the edit form's own edit column.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildItemsGridEditFormSettings(ByVal settings As Global.Telerik.Web.UI.GridEditFormSettings)
        Me.BuildItemsGridEditColumn(settings.EditColumn)
    End Sub

    ''' <summary>
    ''' Configures the grid's master table in this order: the command item template, how rows are
    ''' edited, where the command bar sits, then the columns and the edit form settings.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildItemsGridMasterTableView(ByVal tableView As Global.Telerik.Web.UI.GridTableView)
        ' CompiledTemplateBuilder, unlike the bindable builder used by the columns, takes no
        ' extract-values delegate, because the command item template only builds controls.
        tableView.CommandItemTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.BuildCommandItemTemplate))
        ' With False, the grid keeps only the data fields that its columns and keys use, not every
        ' field of the data source. A field that code reads but no column uses may not be there.
        tableView.RetrieveAllDataFields = False
        ' InPlace editing swaps a row's cells to their edit templates inside the row itself, and
        ' this is what makes each template column's EditItemTemplate show.
        tableView.EditMode = Global.Telerik.Web.UI.GridEditMode.InPlace
        ' The command item built from BuildCommandItemTemplate is shown only below the rows.
        tableView.CommandItemDisplay = Global.Telerik.Web.UI.GridCommandItemDisplay.Bottom
        Me.BuildItemsGridColumns(tableView.Columns)
        Me.BuildItemsGridEditFormSettings(tableView.EditFormSettings)
    End Sub

    ''' <summary>
    ''' Wrap False keeps each row's cell content on one line, so long values widen the grid instead
    ''' of raising the row height.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildItemsGridItemStyle(ByVal style As Global.Telerik.Web.UI.GridTableItemStyle)
        style.Wrap = False
    End Sub

    ''' <summary>
    ''' Creates the work order items grid, stores it in gridWorkorderItems, configures it and wires
    ''' its events.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildGridWorkorderItems() As Global.Telerik.Web.UI.RadGrid
        Dim grid As New Global.Telerik.Web.UI.RadGrid()
        ' The field is assigned before any setup so that it refers to the same instance that is
        ' configured and returned.
        gridWorkorderItems = grid
        grid.TemplateControl = Me
        grid.ApplyStyleSheetSkin(Me)
        grid.ID = Global.A.M.A(85886)
        ' Automatic column generation is off, so only the eleven columns added by
        ' BuildItemsGridColumns appear. A new data field shows nothing until a column is added for
        ' it.
        grid.AutoGenerateColumns = False
        grid.EnableViewState = True
        grid.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.NotSet
        ' Client settings come from BuildGridClientSettings and are applied before the master
        ' table is set up.
        Me.BuildGridClientSettings(grid.ClientSettings)
        Me.BuildItemsGridMasterTableView(grid.MasterTableView)
        Me.BuildItemsGridItemStyle(grid.ItemStyle)
        ' NeedDataSource is where the grid gets its data whenever it must rebind. ItemDataBound
        ' runs for each row after binding, and ItemCommand is raised for the commands of the
        ' button and edit columns.
        AddHandler grid.NeedDataSource, AddressOf gridWorkorderItems_NeedDataSource
        AddHandler grid.ItemDataBound, AddressOf gridWorkorderItems_ItemDataBound
        AddHandler grid.SelectedIndexChanged, AddressOf gridWorkorderItems_SelectedIndexChanged
        AddHandler grid.ItemCommand, AddressOf gridWorkorderItems_ItemCommand
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = grid
        traceData(2) = 18118
        traceData(3) = 6106
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return grid
    End Function

    ''' <summary>
    ''' Static markup placed around the tab strip. BuildTabsLiteral2 and BuildTabsLiteral3 take the
    ''' same argument, 37583.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildTabsLiteral1() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(23995))
        literal.TemplateControl = Me
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = literal
        traceData(2) = 24224
        traceData(3) = 26
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildTabsLiteral2() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(37583))
        literal.TemplateControl = Me
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = literal
        traceData(2) = 24295
        traceData(3) = 10
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Each of the ten BuildTab methods follows one pattern: it sets Text and a PageViewID, and the
    ''' PageViewID ties the tab to a page view in the multipage that the strip names.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildTab1() As Global.Telerik.Web.UI.RadTab
        Dim tab As New Global.Telerik.Web.UI.RadTab()
        tab.ApplyStyleSheetSkin(Me)
        tab.Text = Global.A.M.A(90307)
        tab.PageViewID = Global.A.M.A(90326)
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = tab
        traceData(2) = 24481
        traceData(3) = 100
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return tab
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildTab2() As Global.Telerik.Web.UI.RadTab
        Dim tab As New Global.Telerik.Web.UI.RadTab()
        tab.ApplyStyleSheetSkin(Me)
        tab.Text = Global.A.M.A(26047)
        tab.PageViewID = Global.A.M.A(90333)
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = tab
        traceData(2) = 24599
        traceData(3) = 128
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return tab
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildTab3() As Global.Telerik.Web.UI.RadTab
        Dim tab As New Global.Telerik.Web.UI.RadTab()
        tab.ApplyStyleSheetSkin(Me)
        tab.Text = Global.A.M.A(90340)
        tab.PageViewID = Global.A.M.A(90397)
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = tab
        traceData(2) = 24745
        traceData(3) = 119
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return tab
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildTab4() As Global.Telerik.Web.UI.RadTab
        Dim tab As New Global.Telerik.Web.UI.RadTab()
        tab.ApplyStyleSheetSkin(Me)
        tab.Text = Global.A.M.A(26228)
        tab.PageViewID = Global.A.M.A(90404)
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = tab
        traceData(2) = 24882
        traceData(3) = 119
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return tab
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildTab5() As Global.Telerik.Web.UI.RadTab
        Dim tab As New Global.Telerik.Web.UI.RadTab()
        tab.ApplyStyleSheetSkin(Me)
        tab.Text = Global.A.M.A(26355)
        tab.PageViewID = Global.A.M.A(90411)
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = tab
        traceData(2) = 25019
        traceData(3) = 120
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return tab
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildTab6() As Global.Telerik.Web.UI.RadTab
        Dim tab As New Global.Telerik.Web.UI.RadTab()
        tab.ApplyStyleSheetSkin(Me)
        tab.Text = Global.A.M.A(26488)
        tab.PageViewID = Global.A.M.A(90418)
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = tab
        traceData(2) = 25157
        traceData(3) = 121
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return tab
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildTab7() As Global.Telerik.Web.UI.RadTab
        Dim tab As New Global.Telerik.Web.UI.RadTab()
        tab.ApplyStyleSheetSkin(Me)
        tab.Text = Global.A.M.A(26754)
        tab.PageViewID = Global.A.M.A(90425)
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = tab
        traceData(2) = 25296
        traceData(3) = 122
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return tab
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildTab8() As Global.Telerik.Web.UI.RadTab
        Dim tab As New Global.Telerik.Web.UI.RadTab()
        tab.ApplyStyleSheetSkin(Me)
        tab.Text = Global.A.M.A(26627)
        tab.PageViewID = Global.A.M.A(90432)
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = tab
        traceData(2) = 25436
        traceData(3) = 119
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return tab
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildTab9() As Global.Telerik.Web.UI.RadTab
        Dim tab As New Global.Telerik.Web.UI.RadTab()
        tab.ApplyStyleSheetSkin(Me)
        tab.Text = Global.A.M.A(90439)
        tab.PageViewID = Global.A.M.A(90514)
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = tab
        traceData(2) = 25573
        traceData(3) = 128
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return tab
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildTab10() As Global.Telerik.Web.UI.RadTab
        Dim tab As New Global.Telerik.Web.UI.RadTab()
        tab.ApplyStyleSheetSkin(Me)
        tab.Text = Global.A.M.A(26934)
        tab.PageViewID = Global.A.M.A(90521)
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = tab
        traceData(2) = 25719
        traceData(3) = 127
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return tab
    End Function

    ''' <summary>
    ''' Adds the ten tabs in order, and each tab's position in the collection is its index, so the
    ''' tab from BuildTab1 becomes index 0.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildTabStripTabs(ByVal tabs As Global.Telerik.Web.UI.RadTabCollection)
        Dim tab1 As Global.Telerik.Web.UI.RadTab = BuildTab1()
        tabs.Add(tab1)
        Dim tab2 As Global.Telerik.Web.UI.RadTab = BuildTab2()
        tabs.Add(tab2)
        Dim tab3 As Global.Telerik.Web.UI.RadTab = BuildTab3()
        tabs.Add(tab3)
        Dim tab4 As Global.Telerik.Web.UI.RadTab = BuildTab4()
        tabs.Add(tab4)
        Dim tab5 As Global.Telerik.Web.UI.RadTab = BuildTab5()
        tabs.Add(tab5)
        Dim tab6 As Global.Telerik.Web.UI.RadTab = BuildTab6()
        tabs.Add(tab6)
        Dim tab7 As Global.Telerik.Web.UI.RadTab = BuildTab7()
        tabs.Add(tab7)
        Dim tab8 As Global.Telerik.Web.UI.RadTab = BuildTab8()
        tabs.Add(tab8)
        Dim tab9 As Global.Telerik.Web.UI.RadTab = BuildTab9()
        tabs.Add(tab9)
        Dim tab10 As Global.Telerik.Web.UI.RadTab = BuildTab10()
        tabs.Add(tab10)
    End Sub

    ''' <summary>
    ''' Creates the tab strip, stores it in RadTabStrip1 and links it to its multipage, so that
    ''' picking a tab shows the matching page view.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildRadTabStrip1() As Global.Telerik.Web.UI.RadTabStrip
        Dim strip As New Global.Telerik.Web.UI.RadTabStrip()
        RadTabStrip1 = strip
        strip.TemplateControl = Me
        strip.ApplyStyleSheetSkin(Me)
        strip.ID = Global.A.M.A(90530)
        ' MultiPageID must match the ID of the multipage that holds the page views named by each
        ' tab's PageViewID.
        strip.MultiPageID = Global.A.M.A(90555)
        ' Index 0 is the tab from BuildTab1, so the page view named by argument 90326 is shown
        ' first.
        strip.SelectedIndex = 0
        ' CausesValidation is False, so switching tabs does not run the page's validators, and a
        ' user can change tabs while fields on another tab are still invalid.
        strip.CausesValidation = False
        Me.BuildTabStripTabs(strip.Tabs)
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = strip
        traceData(2) = 24305
        traceData(3) = 1594
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return strip
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildTabsLiteral3() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(37583))
        literal.TemplateControl = Me
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = literal
        traceData(2) = 25899
        traceData(3) = 10
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Static markup for the unit section. Unlike the column and tab literals, the unit literals
    ''' and controls built from here on do not set TemplateControl.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildUnitLiteral1() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(45723))
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = literal
        traceData(2) = 25996
        traceData(3) = 14
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildUnitLiteral2() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(45723))
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = literal
        traceData(2) = 26022
        traceData(3) = 14
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildUnitLiteral3() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(90582))
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = literal
        traceData(2) = 26081
        traceData(3) = 106
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' A plain label with fixed text and full width. It has no ID and no page field, so code cannot
    ''' look it up or change it later.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildUnitServiceTypeLabel() As System.Web.UI.WebControls.Label
        Dim label As New System.Web.UI.WebControls.Label()
        label.ApplyStyleSheetSkin(Me)
        label.Text = Global.A.M.A(90796)
        label.Width = New System.Web.UI.WebControls.Unit(100.0, System.Web.UI.WebControls.UnitType.Percentage)
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = label
        traceData(2) = 26187
        traceData(3) = 69
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return label
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildUnitLiteral4() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(90837))
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = literal
        traceData(2) = 26256
        traceData(3) = 51
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Creates the service type combo box and stores it in cbWorkorderItemUnitServiceTypeID.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildCbWorkorderItemUnitServiceTypeID() As Global.Telerik.Web.UI.RadComboBox
        Dim combo As New Global.Telerik.Web.UI.RadComboBox()
        cbWorkorderItemUnitServiceTypeID = combo
        combo.ApplyStyleSheetSkin(Me)
        combo.ID = Global.A.M.A(79304)
        ' View state is off, so the combo's item list is not kept between requests, and the items
        ' come from the ItemsRequested handler each time they are requested.
        combo.EnableViewState = False
        ' ShowMoreResultsBox shows a box for loading more results, which works with the
        ' ItemsRequested handler supplying the items in batches.
        combo.ShowMoreResultsBox = True
        combo.Width = New System.Web.UI.WebControls.Unit(100.0, System.Web.UI.WebControls.UnitType.Percentage)
        ' MarkFirstMatch highlights the first item that matches the typed text.
        combo.MarkFirstMatch = True
        AddHandler combo.ItemsRequested, AddressOf cbWorkorderItemUnitServiceTypeID_ItemsRequested
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = combo
        traceData(2) = 26307
        traceData(3) = 332
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return combo
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildUnitLiteral5() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(90940))
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = literal
        traceData(2) = 26639
        traceData(3) = 162
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Creates btnUnitID, which is a Label, so code using this field works with Label members such
    ''' as Text and not with button events.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildBtnUnitID() As System.Web.UI.WebControls.Label
        Dim label As New System.Web.UI.WebControls.Label()
        btnUnitID = label
        label.ApplyStyleSheetSkin(Me)
        label.ID = Global.A.M.A(91266)
        ' View state is off, so any text set from code is lost on postback and must be set again
        ' on each request. The markup default uses argument 90307, the same argument as the first
        ' tab's text.
        label.EnableViewState = False
        label.Text = Global.A.M.A(90307)
        label.Width = New System.Web.UI.WebControls.Unit(100.0, System.Web.UI.WebControls.UnitType.Percentage)
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = label
        traceData(2) = 26801
        traceData(3) = 126
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return label
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildUnitLiteral6() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(44157))
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = literal
        traceData(2) = 26927
        traceData(3) = 26
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Creates the unit combo box and stores it in cbWorkorderItemUnitID. Like the service type
    ''' combo, it loads its items on demand through ItemsRequested.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildCbWorkorderItemUnitID() As Global.Telerik.Web.UI.RadComboBox
        Dim combo As New Global.Telerik.Web.UI.RadComboBox()
        cbWorkorderItemUnitID = combo
        combo.ApplyStyleSheetSkin(Me)
        combo.ID = Global.A.M.A(79369)
        combo.EnableViewState = False
        ' AutoPostBack is False, so choosing a unit does not post the page back by itself, and the
        ' choice reaches the server only with the next postback.
        combo.AutoPostBack = False
        combo.ShowMoreResultsBox = True
        combo.Width = New System.Web.UI.WebControls.Unit(100.0, System.Web.UI.WebControls.UnitType.Percentage)
        combo.MarkFirstMatch = True
        AddHandler combo.ItemsRequested, AddressOf cbWorkorderItemUnitID_ItemsRequested
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = combo
        traceData(2) = 26953
        traceData(3) = 303
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return combo
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildUnitLiteral7() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(91285))
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = literal
        traceData(2) = 27256
        traceData(3) = 50
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Creates the hlMetered link with no text. View state is off, so any text or URL set in code
    ''' must be set again on every request, or the link renders empty after a postback.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildHlMetered() As System.Web.UI.WebControls.HyperLink
        Dim link As New System.Web.UI.WebControls.HyperLink()
        hlMetered = link
        link.ApplyStyleSheetSkin(Me)
        link.ID = Global.A.M.A(91386)
        link.EnableViewState = False
        link.Text = ""
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = link
        traceData(2) = 27306
        traceData(3) = 79
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return link
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildUnitLiteral8() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(91405))
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = literal
        traceData(2) = 27385
        traceData(3) = 146
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Creates the warranty info box as a read-only multiline text box with ten rows and 98 percent
    ''' width.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildEdWarrantyInfo() As System.Web.UI.WebControls.TextBox
        Dim textBox As New System.Web.UI.WebControls.TextBox()
        edWarrantyInfo = textBox
        textBox.ApplyStyleSheetSkin(Me)
        textBox.ID = Global.A.M.A(79412)
        ' A read-only TextBox ignores posted values, and with view state off its text is not
        ' restored either. The text must therefore be assigned on every request to show after a
        ' postback.
        textBox.EnableViewState = False
        textBox.ReadOnly = True
        textBox.Rows = 10
        textBox.TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine
        textBox.Width = New System.Web.UI.WebControls.Unit(98.0, System.Web.UI.WebControls.UnitType.Percentage)
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = textBox
        traceData(2) = 27531
        traceData(3) = 170
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return textBox
    End Function

    ''' <summary>
    ''' The last piece of static markup in the unit section.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildUnitLiteral9() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(91699))
        Dim traceData As Object() = New Object(4) {}
        traceData(0) = literal
        traceData(2) = 27701
        traceData(3) = 38
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function
End Class
End Namespace
