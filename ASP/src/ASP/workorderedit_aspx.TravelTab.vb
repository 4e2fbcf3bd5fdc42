Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP

    Partial Public Class workorderedit_aspx
        Inherits WorkorderEdit
        Implements System.Web.IHttpHandler

        Private Function BuildTravelTemplateColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            ' Passing Nothing as the extract method means no two-way bound values are collected
            ' from the edit template. Handlers must find the template's controls by ID to read
            ' input.
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildTravelColumn6ItemTemplate), Nothing)
            column.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildTravelColumn6EditTemplate), Nothing)
            column.HeaderText = Global.A.M.A(93172)
            ' UniqueName and HeaderText use the same key, so changing the header text also changes
            ' the name handlers use to find this column.
            column.UniqueName = Global.A.M.A(93172)
            Return column
        End Function

        Private Function BuildTravelDecimalColumn1() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.DataField = Global.A.M.A(84998)
            column.UniqueName = Global.A.M.A(84998)
            column.HeaderText = Global.A.M.A(84998)
            ' The column is typed as Decimal so the format string below is applied as a numeric
            ' format. All three amount columns share the same format key.
            column.DataType = GetType(Decimal)
            column.DataFormatString = Global.A.M.A(56176)
            Return column
        End Function

        Private Function BuildTravelDecimalColumn2() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.DataField = Global.A.M.A(84956)
            column.UniqueName = Global.A.M.A(84956)
            column.HeaderText = Global.A.M.A(84956)
            column.DataType = GetType(Decimal)
            column.DataFormatString = Global.A.M.A(56176)
            Return column
        End Function

        Private Function BuildTravelDecimalColumn3() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.DataField = Global.A.M.A(85035)
            column.UniqueName = Global.A.M.A(85035)
            column.HeaderText = Global.A.M.A(85035)
            column.DataType = GetType(Decimal)
            column.DataFormatString = Global.A.M.A(56176)
            Return column
        End Function

        Private Sub SetTravelButtonHeaderStyle(ByVal style As TableItemStyle)
            ' A fixed 16px header width keeps the image-button column as narrow as its icon. The
            ' delete column below uses 24px.
            style.Width = New Unit(16.0R, UnitType.Pixel)
        End Sub

        Private Function BuildTravelButtonColumn() As GridButtonColumn
            Dim column As New GridButtonColumn()
            column.CommandName = Global.A.M.A(1583)
            column.ImageUrl = Global.A.M.A(48000)
            column.UniqueName = Global.A.M.A(8960)
            column.ButtonType = GridButtonColumnType.ImageButton
            SetTravelButtonHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        Private Function BuildTravelIdColumn() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.DataField = Global.A.M.A(45145)
            column.DataType = GetType(System.Guid)
            ' Display = False hides the Guid column with styling, but its cells are still
            ' rendered, so the row's key stays readable. Visible = False would leave the cells out
            ' entirely.
            column.Display = False
            column.UniqueName = Global.A.M.A(45145)
            Return column
        End Function

        Private Sub SetTravelDeleteHeaderStyle(ByVal style As TableItemStyle)
            style.Width = New Unit(24.0R, UnitType.Pixel)
        End Sub

        Private Function BuildTravelDeleteColumn() As GridButtonColumn
            Dim column As New GridButtonColumn()
            ' Delete is a separate image column from the button column above and uses its own
            ' command name, so ItemCommand can tell the two apart.
            column.CommandName = Global.A.M.A(84989)
            column.ImageUrl = Global.A.M.A(92821)
            column.UniqueName = Global.A.M.A(9015)
            ' The grid shows this confirm prompt in the browser before posting the delete command.
            ' If the user cancels, no postback happens.
            column.ConfirmText = Global.A.M.A(92888)
            column.ButtonType = GridButtonColumnType.ImageButton
            SetTravelDeleteHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        Private Sub BuildTravelColumns(ByVal columns As GridColumnCollection)
            ' This column is first, so it is the leftmost in the travel grid.
            Dim editColumn As GridEditCommandColumn = BuildTravelEditCommandColumn()
            columns.Add(editColumn)
            Dim templateColumn1 As GridTemplateColumn = BuildTravelColumn1()
            columns.Add(templateColumn1)
            Dim templateColumn2 As GridTemplateColumn = BuildTravelColumn2()
            columns.Add(templateColumn2)
            Dim templateColumn3 As GridTemplateColumn = BuildTravelColumn3()
            columns.Add(templateColumn3)
            Dim templateColumn4 As GridTemplateColumn = BuildTravelColumn4()
            columns.Add(templateColumn4)
            Dim templateColumn5 As GridTemplateColumn = BuildTravelColumn5()
            columns.Add(templateColumn5)
            Dim templateColumn6 As GridTemplateColumn = BuildTravelTemplateColumn()
            columns.Add(templateColumn6)
            Dim decimalColumn1 As GridBoundColumn = BuildTravelDecimalColumn1()
            columns.Add(decimalColumn1)
            Dim decimalColumn2 As GridBoundColumn = BuildTravelDecimalColumn2()
            columns.Add(decimalColumn2)
            Dim decimalColumn3 As GridBoundColumn = BuildTravelDecimalColumn3()
            columns.Add(decimalColumn3)
            Dim buttonColumn As GridButtonColumn = BuildTravelButtonColumn()
            columns.Add(buttonColumn)
            Dim idColumn As GridBoundColumn = BuildTravelIdColumn()
            columns.Add(idColumn)
            Dim deleteColumn As GridButtonColumn = BuildTravelDeleteColumn()
            columns.Add(deleteColumn)
        End Sub

        Private Sub BuildTravelTableView(ByVal tableView As GridTableView)
            tableView.CommandItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildTravelLinkTemplate))
            ' With this set to False, the grid does not pull every field of the data source into
            ' each item. Handlers that read row values should use fields bound to columns.
            tableView.RetrieveAllDataFields = False
            ' In InPlace mode the EditItemTemplate controls render inside the row being edited,
            ' not in a separate edit form. The template columns therefore supply both a view
            ' template and an edit template.
            tableView.EditMode = GridEditMode.InPlace
            ' The command item template (BuildTravelLinkTemplate) renders below the rows.
            tableView.CommandItemDisplay = GridCommandItemDisplay.Bottom
            ConfigureEditFormSettings(tableView.EditFormSettings)
            ' Columns render left to right in the order they are added. Handlers look columns up
            ' by UniqueName, so renaming a UniqueName means updating them too.
            BuildTravelColumns(tableView.Columns)
        End Sub

        Private Function BuildGridTravel() As RadGrid
            Dim grid As New RadGrid()
            ' The page field is assigned before the grid is set up, so the event handlers wired
            ' below work on this same instance.
            gridTravel = grid
            ' The page's stylesheet skin is applied before any properties are set, so the explicit
            ' values set below take precedence over the skin. The same order is kept for every
            ' skinned control in this file.
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = Global.A.M.A(79283)
            ' Only the columns added in BuildTravelColumns are shown, so a data field needs an
            ' explicit column to appear in the grid.
            grid.AutoGenerateColumns = False
            DisableColumnResize(grid.ClientSettings)
            BuildTravelTableView(grid.MasterTableView)
            AddHandler grid.ItemCommand, AddressOf gridTravel_ItemCommand
            AddHandler grid.ItemDataBound, AddressOf gridTravel_ItemDataBound
            ' The grid raises NeedDataSource whenever it needs data, such as on first load, on
            ' rebind and after edit or delete commands. The data source must therefore be set in
            ' that handler, not by a direct DataBind call.
            AddHandler grid.NeedDataSource, AddressOf gridTravel_NeedDataSource
            AddHandler grid.ItemCreated, AddressOf gridTravel_ItemCreated
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = grid
            traceData(2) = 54071
            traceData(3) = 7575
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return grid
        End Function

        Private Function BuildTravelLiteral1() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(93199))
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 61646
            traceData(3) = 44
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        Private Function BuildTravelLiteral2() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(49282))
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 61718
            traceData(3) = 18
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' The label starts with empty text because it has no view state. The balance is filled in
        ''' elsewhere on each request.
        ''' </summary>
        Private Function BuildLblTravelServiceBankBalance() As Label
            Dim balanceLabel As New Label()
            lblTravelServiceBankBalance = balanceLabel
            balanceLabel.ApplyStyleSheetSkin(Me)
            balanceLabel.ID = Global.A.M.A(93288)
            ' View state is off, so the balance text is not restored on postback. It must be set
            ' on every request, or the label renders empty.
            balanceLabel.EnableViewState = False
            balanceLabel.Text = ""
            ' The balance label spans the full width of its container.
            balanceLabel.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = balanceLabel
            traceData(2) = 61736
            traceData(3) = 137
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return balanceLabel
        End Function

        Private Function BuildTravelLiteral3() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(93010))
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 61873
            traceData(3) = 38
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Builds the travel tab page view: literals, the travel grid, more literals, the bank
        ''' balance label and a closing literal, all in render order.
        ''' </summary>
        Private Function BuildPv6() As RadPageView
            Dim pageView As New RadPageView()
            pv6 = pageView
            pageView.ApplyStyleSheetSkin(Me)
            pageView.ID = Global.A.M.A(90418)
            Dim literal1 As LiteralControl = BuildTrailingLiteral2()
            ' AddParsedSubObject appends children in call order. The literals therefore wrap the
            ' grid and the balance label in the order listed here, and reordering these calls
            ' changes the markup.
            Dim parser As IParserAccessor = pageView
            parser.AddParsedSubObject(literal1)
            Dim literal2 As LiteralControl = BuildTrailingLiteral3()
            parser.AddParsedSubObject(literal2)
            Dim grid As RadGrid = BuildGridTravel()
            parser.AddParsedSubObject(grid)
            Dim literal3 As LiteralControl = BuildTravelLiteral1()
            parser.AddParsedSubObject(literal3)
            Dim literal4 As LiteralControl = BuildTravelLiteral2()
            parser.AddParsedSubObject(literal4)
            Dim balanceLabel As Label = BuildLblTravelServiceBankBalance()
            parser.AddParsedSubObject(balanceLabel)
            Dim literal5 As LiteralControl = BuildTravelLiteral3()
            parser.AddParsedSubObject(literal5)
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = pageView
            traceData(2) = 53976
            traceData(3) = 7957
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return pageView
        End Function

        Private Function BuildPv6TrailingLiteral() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(45723))
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 61933
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        Private Function BuildPv7Literal1() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(49282))
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 61992
            traceData(3) = 18
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        Private Function BuildPv7Literal2() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(49282))
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 62026
            traceData(3) = 18
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Users cannot resize columns in a grid configured with these settings.
        ''' </summary>
        Private Sub BuildExpenseClientSettings(ByVal settings As GridClientSettings)
            DisableColumnResize(settings.Resizing)
        End Sub

        Private Function BuildExpenseCommandLiteral1() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(44096))
            ' Controls created inside a template get the page as their TemplateControl. Relative
            ' paths and resource lookups then resolve against this page, not the grid.
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 62587
            traceData(3) = 30
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        Private Function BuildExpenseAddLinkLiteral() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(49126))
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 62746
            traceData(3) = 77
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        Private Function BuildExpenseAddLink() As LinkButton
            Dim link As New LinkButton()
            link.TemplateControl = Me
            link.ApplyStyleSheetSkin(Me)
            link.ID = Global.A.M.A(2108)
            ' A LinkButton inside the grid's command item template bubbles this command name up to
            ' the grid's ItemCommand event, like a built-in grid command.
            link.CommandName = Global.A.M.A(38779)
            Dim literal As LiteralControl = BuildExpenseAddLinkLiteral()
            Dim parser As IParserAccessor = link
            parser.AddParsedSubObject(literal)
            ' Visibility is set when the command item data binds rather than when the link is
            ' built, because the grid's insert state is only known at bind time.
            AddHandler link.DataBinding, AddressOf ExpenseAddLink_DataBinding
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = link
            traceData(2) = 62617
            traceData(3) = 223
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return link
        End Function

        Public Sub ExpenseAddLink_DataBinding(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim link As LinkButton = DirectCast(sender, LinkButton)
            Dim container As GridItem = DirectCast(link.BindingContainer, GridItem)
            ' The add link is hidden while the expense grid already shows an insert row, so only
            ' one new expense can be open at a time. This runs on each data bind of the command
            ' item, so the link reappears after the insert is saved or cancelled and the grid
            ' rebinds.
            link.Visible = Not gridExpense.MasterTableView.IsItemInserted
        End Sub

        Private Function BuildExpenseCommandLiteral2() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(44157))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 62840
            traceData(3) = 26
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' Builds the expense grid's command item: a literal, the add link, and a literal, appended
        ''' in this order.
        ''' </summary>
        Private Sub BuildExpenseCommandItemTemplate(ByVal container As Control)
            Dim literal1 As LiteralControl = BuildExpenseCommandLiteral1()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal1)
            Dim link As LinkButton = BuildExpenseAddLink()
            parser.AddParsedSubObject(link)
            Dim literal2 As LiteralControl = BuildExpenseCommandLiteral2()
            parser.AddParsedSubObject(literal2)
        End Sub

        Private Sub SetEditFormEditColumn(ByVal column As GridEditCommandColumn)
            column.UniqueName = Global.A.M.A(74257)
            column.CancelImageUrl = Global.A.M.A(49319)
            ' With ButtonType set to ImageButton, the buttons render as the image URLs, and the
            ' texts are blanked.
            column.CancelText = ""
            column.EditImageUrl = Global.A.M.A(49366)
            column.EditText = ""
            column.UpdateImageUrl = Global.A.M.A(49409)
            column.UpdateText = ""
            column.InsertText = ""
            ' Insert uses the same image key as Update, so saving a new row and saving an edit
            ' look the same.
            column.InsertImageUrl = Global.A.M.A(49409)
            column.ButtonType = GridButtonColumnType.ImageButton
        End Sub

        Private Sub BuildExpenseEditFormSettings(ByVal settings As GridEditFormSettings)
            SetEditFormEditColumn(settings.EditColumn)
        End Sub

        Private Sub SetEditColumnHeaderStyle(ByVal style As TableItemStyle)
            style.Width = New Unit(16.0R, UnitType.Pixel)
        End Sub

        ''' <summary>
        ''' The image and text settings are the same as SetEditFormEditColumn. This column also sets
        ''' a 16px header width, so change both together to keep the row buttons and the edit form
        ''' buttons consistent.
        ''' </summary>
        Private Function BuildExpenseEditCommandColumn() As GridEditCommandColumn
            Dim column As New GridEditCommandColumn()
            column.UniqueName = Global.A.M.A(8939)
            column.CancelImageUrl = Global.A.M.A(49319)
            column.CancelText = ""
            column.EditImageUrl = Global.A.M.A(49366)
            column.EditText = ""
            column.UpdateImageUrl = Global.A.M.A(49409)
            column.UpdateText = ""
            column.InsertText = ""
            column.InsertImageUrl = Global.A.M.A(49409)
            column.ButtonType = GridButtonColumnType.ImageButton
            ' The header width limits the edit column to the size of one icon.
            SetEditColumnHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        Private Function BuildComboColumn1ItemOpen() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 64077
            traceData(3) = 38
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        Private Function BuildComboColumn1Label() As Label
            Dim itemLabel As New Label()
            itemLabel.TemplateControl = Me
            itemLabel.ApplyStyleSheetSkin(Me)
            itemLabel.ID = Global.A.M.A(83999)
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = itemLabel
            traceData(2) = 64115
            traceData(3) = 51
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return itemLabel
        End Function

        Private Function BuildComboColumn1ItemClose() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 64166
            traceData(3) = 34
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        Private Sub BuildComboColumn1ItemTemplate(ByVal container As Control)
            Dim literal1 As LiteralControl = BuildComboColumn1ItemOpen()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal1)
            Dim itemLabel As Label = BuildComboColumn1Label()
            parser.AddParsedSubObject(itemLabel)
            Dim literal2 As LiteralControl = BuildComboColumn1ItemClose()
            parser.AddParsedSubObject(literal2)
        End Sub

        Private Function BuildComboColumn1EditOpen() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 64267
            traceData(3) = 38
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        Private Function BuildComboColumn1Combo() As RadComboBox
            Dim combo As New RadComboBox()
            combo.TemplateControl = Me
            combo.ApplyStyleSheetSkin(Me)
            combo.ID = Global.A.M.A(83945)
            ' While the user types, the combo highlights the first item whose text starts with the
            ' typed characters.
            combo.MarkFirstMatch = True
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = combo
            traceData(2) = 64305
            traceData(3) = 130
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return combo
        End Function

        Private Function BuildComboColumn1EditClose() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 64435
            traceData(3) = 34
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        Private Sub BuildComboColumn1EditTemplate(ByVal container As Control)
            Dim literal1 As LiteralControl = BuildComboColumn1EditOpen()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal1)
            Dim combo As RadComboBox = BuildComboColumn1Combo()
            parser.AddParsedSubObject(combo)
            Dim literal2 As LiteralControl = BuildComboColumn1EditClose()
            parser.AddParsedSubObject(literal2)
        End Sub

        Private Function BuildExpenseTemplateColumn1() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            ' Item and edit templates differ: a Label shows the value while browsing and a
            ' RadComboBox replaces it in edit mode. The two use different IDs, so code must search
            ' for the right control for the row's mode.
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildComboColumn1ItemTemplate), Nothing)
            column.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildComboColumn1EditTemplate), Nothing)
            column.UniqueName = Global.A.M.A(91776)
            column.HeaderText = Global.A.M.A(91776)
            Return column
        End Function

        Private Function BuildComboColumn2ItemOpen() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 64711
            traceData(3) = 38
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        Private Function BuildComboColumn2Label() As Label
            Dim itemLabel As New Label()
            itemLabel.TemplateControl = Me
            itemLabel.ApplyStyleSheetSkin(Me)
            itemLabel.ID = Global.A.M.A(84583)
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = itemLabel
            traceData(2) = 64749
            traceData(3) = 50
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return itemLabel
        End Function

        Private Function BuildComboColumn2ItemClose() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 64799
            traceData(3) = 34
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        Private Sub BuildComboColumn2ItemTemplate(ByVal container As Control)
            Dim literal1 As LiteralControl = BuildComboColumn2ItemOpen()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal1)
            Dim itemLabel As Label = BuildComboColumn2Label()
            parser.AddParsedSubObject(itemLabel)
            Dim literal2 As LiteralControl = BuildComboColumn2ItemClose()
            parser.AddParsedSubObject(literal2)
        End Sub

        Private Function BuildComboColumn2EditOpen() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 64900
            traceData(3) = 38
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        Private Function BuildComboColumn2Combo() As RadComboBox
            Dim combo As New RadComboBox()
            combo.TemplateControl = Me
            combo.ApplyStyleSheetSkin(Me)
            combo.ID = Global.A.M.A(84482)
            combo.MarkFirstMatch = True
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = combo
            traceData(2) = 64938
            traceData(3) = 129
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return combo
        End Function

        Private Function BuildComboColumn2EditClose() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 65067
            traceData(3) = 34
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        Private Sub BuildComboColumn2EditTemplate(ByVal container As Control)
            Dim literal1 As LiteralControl = BuildComboColumn2EditOpen()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal1)
            Dim combo As RadComboBox = BuildComboColumn2Combo()
            parser.AddParsedSubObject(combo)
            Dim literal2 As LiteralControl = BuildComboColumn2EditClose()
            parser.AddParsedSubObject(literal2)
        End Sub

        Private Function BuildExpenseTemplateColumn2() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            ' Same pattern as the first combo column: a Label in view mode and a RadComboBox in
            ' edit mode, with no automatic value extraction.
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildComboColumn2ItemTemplate), Nothing)
            column.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildComboColumn2EditTemplate), Nothing)
            column.UniqueName = Global.A.M.A(93343)
            column.HeaderText = Global.A.M.A(93343)
            Return column
        End Function

        ''' <summary>
        ''' A plain bound column, so it shows its data field as read-only text and adds no edit
        ''' controls.
        ''' </summary>
        Private Function BuildExpenseBoundColumn() As GridBoundColumn
            Dim column As New GridBoundColumn()
            column.DataField = Global.A.M.A(7123)
            column.UniqueName = Global.A.M.A(7123)
            column.HeaderText = Global.A.M.A(7123)
            Return column
        End Function

        Private Function BuildTextColumnItemOpen() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 65499
            traceData(3) = 38
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        Private Function BuildTextColumnLabel() As Label
            Dim itemLabel As New Label()
            itemLabel.TemplateControl = Me
            itemLabel.ApplyStyleSheetSkin(Me)
            itemLabel.ID = Global.A.M.A(83742)
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = itemLabel
            traceData(2) = 65537
            traceData(3) = 54
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return itemLabel
        End Function

        Private Function BuildTextColumnItemClose() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 65591
            traceData(3) = 34
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' This item template only shows the value in a Label. Any edit control for this column
        ''' comes from a separate edit template.
        ''' </summary>
        Private Sub BuildTextColumnItemTemplate(ByVal container As Control)
            Dim literal1 As LiteralControl = BuildTextColumnItemOpen()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal1)
            Dim itemLabel As Label = BuildTextColumnLabel()
            parser.AddParsedSubObject(itemLabel)
            Dim literal2 As LiteralControl = BuildTextColumnItemClose()
            parser.AddParsedSubObject(literal2)
        End Sub

        Private Function BuildExpenseEditLiteral1() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 65692
            traceData(3) = 38
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        Private Function BuildExpenseEditTextBox() As TextBox
            Dim textBox As New TextBox()
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = Global.A.M.A(83554)
            ' With view state off, the notes text still comes from the posted form data on
            ' postback. Only the server-side change tracking for the value is lost.
            textBox.EnableViewState = False
            textBox.Rows = 10
            ' MultiLine mode renders a text area, and Rows = 10 sets its visible height. Width
            ' fills the container.
            textBox.TextMode = TextBoxMode.MultiLine
            textBox.Width = New Unit(100.0R, UnitType.Percentage)
            ' MaxLength 255 caps the notes at 255 characters.
            textBox.MaxLength = 255
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = textBox
            traceData(2) = 65730
            traceData(3) = 182
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return textBox
        End Function
    End Class
End Namespace
