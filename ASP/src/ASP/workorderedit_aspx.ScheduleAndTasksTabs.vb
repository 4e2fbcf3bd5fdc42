Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
    Partial Public Class workorderedit_aspx
        Inherits WorkorderEdit

#Region "Schedule Tab"

        Private Function BuildGridScheduledUsers() As RadGrid
            Dim c As New RadGrid()
            ' The page field points at the grid before it is configured, so handlers and other
            ' members reach this same instance through gridScheduledUsers.
            gridScheduledUsers = c
            ' The stylesheet skin is applied before any property is set, so every value set after
            ' this line overrides the skin.
            c.ApplyStyleSheetSkin(Me)
            c.ID = "gridScheduledUsers"
            c.AutoGenerateColumns = False
            ' NotSet leaves alignment to the skin and page styles.
            c.HorizontalAlign = HorizontalAlign.NotSet
            __ConfigControltagGridClientSettings(c.ClientSettings)
            __ConfigControltag(c.MasterTableView)
            ' The grid raises NeedDataSource whenever it needs rows, so data is supplied there
            ' rather than through an explicit DataBind call.
            AddHandler c.NeedDataSource, AddressOf gridScheduledUsers_NeedDataSource
            AddHandler c.ItemCommand, AddressOf gridScheduledUsers_ItemCommand
            AddHandler c.ItemDataBound, AddressOf gridScheduledUsers_ItemDataBound
            ' ItemCreated fires on every request, including postbacks where items are rebuilt from
            ' view state. ItemDataBound fires only when the grid binds. Per-item setup that must
            ' survive postbacks belongs in ItemCreated.
            AddHandler c.ItemCreated, AddressOf gridScheduledUsers_ItemCreated
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 27875
            e(3) = 5140
            e(4) = False
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildSchedulePageLiteral2() As LiteralControl
            Dim c As New LiteralControl("")
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 33015
            e(3) = 14
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildPageViewSchedule() As RadPageView
            Dim c As New RadPageView()
            pv2 = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = "pv2"
            Dim e As LiteralControl = __BuildControltagBlockquote1()
            ' Children are added through IParserAccessor in the order they render. The grid sits
            ' between the two literals, and moving a call moves the markup around it.
            Dim g As IParserAccessor = c
            g.AddParsedSubObject(e)
            Dim i As RadGrid = BuildGridScheduledUsers()
            g.AddParsedSubObject(i)
            Dim o As LiteralControl = BuildSchedulePageLiteral2()
            g.AddParsedSubObject(o)
            Dim p As Object() = New Object(4) {}
            p(0) = c
            p(2) = 27812
            p(3) = 5239
            p(4) = False
            SetTraceData(p)
            Return c
        End Function

        Private Function BuildMultiPageLiteral1() As LiteralControl
            Dim c As New LiteralControl("")
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 33051
            e(3) = 14
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

#End Region

#Region "Tasks Tab"

        Private Function BuildTasksPageLiteral1() As LiteralControl
            Dim c As New LiteralControl("")
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 33110
            e(3) = 18
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildTasksPageLiteral2() As LiteralControl
            Dim c As New LiteralControl("")
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 33141
            e(3) = 18
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildLinkButton1() As LinkButton
            Dim c As New LinkButton()
            LinkButton1 = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = "LinkButton1"
            ' View state is off, so text or settings set at run time are not restored on postback
            ' and must be set again on every request.
            c.EnableViewState = False
            c.Text = ""
            ' The width is a percentage, so the link spans its container.
            c.Width = New Unit(100.0R, UnitType.Percentage)
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 33159
            e(3) = 150
            e(4) = False
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildTasksPageLiteral3() As LiteralControl
            Dim c As New LiteralControl("")
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 33309
            e(3) = 6
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildBtnNew2() As ImageButton
            Dim c As New ImageButton()
            btnNew2 = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = "btnNew2"
            c.AlternateText = ""
            c.ImageUrl = ""
            ' An ImageButton click always posts back, and btnAddTask_Click runs on the server
            ' after the posted data is loaded.
            AddHandler c.Click, AddressOf btnAddTask_Click
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 33315
            e(3) = 156
            e(4) = False
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildTasksPageLiteral4() As LiteralControl
            Dim c As New LiteralControl("")
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 33471
            e(3) = 18
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildCbWorkorderItemTasks() As RadComboBox
            Dim c As New RadComboBox()
            cbWorkorderItemTasks = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = "cbWorkorderItemTasks"
            ' View state is off, so the combo's items are not restored on postback and must be
            ' loaded again on each request.
            c.EnableViewState = False
            ' MarkFirstMatch highlights the first item that matches the typed text.
            c.MarkFirstMatch = True
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 33489
            e(3) = 148
            e(4) = False
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildTasksPageLiteral5() As LiteralControl
            Dim c As New LiteralControl("")
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 33637
            e(3) = 72
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Sub ConfigureTasksGridResizing(resizing As GridResizing)
            ' Column resizing is turned off on the client, so the widths set on the header styles,
            ' 16 px on the button columns, are kept.
            resizing.AllowColumnResize = False
        End Sub

        Private Sub ConfigureTasksGridClientSettings(settings As GridClientSettings)
            ConfigureTasksGridResizing(settings.Resizing)
        End Sub

        Private Sub ConfigureTasksEditColumnHeaderStyle(style As TableItemStyle)
            ' 16 px holds a single image button, which is what the edit column renders.
            style.Width = New Unit(16.0R, UnitType.Pixel)
        End Sub

        Private Function BuildTasksEditColumn() As GridEditCommandColumn
            Dim c As New GridEditCommandColumn()
            c.UniqueName = ""
            c.CancelImageUrl = ""
            c.CancelText = ""
            c.EditImageUrl = ""
            c.EditText = ""
            c.UpdateImageUrl = ""
            c.UpdateText = ""
            c.InsertText = ""
            c.InsertImageUrl = ""
            ' ImageButton makes the edit, update, insert and cancel commands render as images
            ' rather than text links.
            c.ButtonType = GridButtonColumnType.ImageButton
            ConfigureTasksEditColumnHeaderStyle(c.HeaderStyle)
            Return c
        End Function

        Private Function BuildTasksTaskItemLiteral1() As LiteralControl
            Dim c As New LiteralControl("")
            ' TemplateControl ties the control to this page, so relative URLs and binding
            ' expressions inside the template resolve against it.
            c.TemplateControl = Me
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 34904
            e(3) = 38
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildTasksTaskLabel() As Label
            Dim c As New Label()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 34942
            e(3) = 50
            e(4) = False
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildTasksTaskItemLiteral2() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 34992
            e(3) = 34
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Sub BuildTasksTaskItemTemplate(container As Control)
            Dim c As LiteralControl = BuildTasksTaskItemLiteral1()
            Dim e As IParserAccessor = container
            e.AddParsedSubObject(c)
            Dim g As Label = BuildTasksTaskLabel()
            e.AddParsedSubObject(g)
            Dim i As LiteralControl = BuildTasksTaskItemLiteral2()
            e.AddParsedSubObject(i)
        End Sub

        Private Function BuildTasksTaskEditLiteral1() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 35093
            e(3) = 38
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildTasksTaskCombo() As RadComboBox
            Dim c As New RadComboBox()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            c.MarkFirstMatch = True
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 35131
            e(3) = 129
            e(4) = False
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildTasksTaskEditLiteral2() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 35260
            e(3) = 34
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Sub BuildTasksTaskEditTemplate(container As Control)
            Dim c As LiteralControl = BuildTasksTaskEditLiteral1()
            Dim e As IParserAccessor = container
            e.AddParsedSubObject(c)
            Dim g As RadComboBox = BuildTasksTaskCombo()
            e.AddParsedSubObject(g)
            Dim i As LiteralControl = BuildTasksTaskEditLiteral2()
            e.AddParsedSubObject(i)
        End Sub

        Private Function BuildTasksTaskColumn() As GridTemplateColumn
            Dim c As New GridTemplateColumn()
            ' Passing Nothing as the extract method means no two-way bound values are pulled out
            ' of the edit template. Update and insert handlers have to find the combo in the
            ' edited item and read it themselves.
            c.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildTasksTaskItemTemplate), Nothing)
            c.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildTasksTaskEditTemplate), Nothing)
            c.UniqueName = ""
            c.HeaderText = ""
            Return c
        End Function

        Private Function BuildTasksColumn2Literal1() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 35518
            e(3) = 38
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildTasksColumn2Label() As Label
            Dim c As New Label()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 35556
            e(3) = 51
            e(4) = False
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildTasksColumn2Literal2() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 35607
            e(3) = 34
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Sub BuildTasksColumn2ItemTemplate(container As Control)
            Dim c As LiteralControl = BuildTasksColumn2Literal1()
            Dim e As IParserAccessor = container
            e.AddParsedSubObject(c)
            Dim g As Label = BuildTasksColumn2Label()
            e.AddParsedSubObject(g)
            Dim i As LiteralControl = BuildTasksColumn2Literal2()
            e.AddParsedSubObject(i)
        End Sub

        Private Function BuildTasksColumn2() As GridTemplateColumn
            Dim c As New GridTemplateColumn()
            ' Only an item template is given, so this column stays read-only while the row is in
            ' edit mode.
            c.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildTasksColumn2ItemTemplate), Nothing)
            c.UniqueName = ""
            c.HeaderText = ""
            Return c
        End Function

        Private Sub ConfigureTasksDeleteColumnHeaderStyle(style As TableItemStyle)
            style.Width = New Unit(16.0R, UnitType.Pixel)
        End Sub

        Private Function BuildTasksDeleteColumn() As GridButtonColumn
            Dim c As New GridButtonColumn()
            c.CommandName = ""
            c.ImageUrl = ""
            c.UniqueName = ""
            c.ButtonType = GridButtonColumnType.ImageButton
            ConfigureTasksDeleteColumnHeaderStyle(c.HeaderStyle)
            Return c
        End Function

        Private Function BuildTasksIdColumn() As GridBoundColumn
            Dim c As New GridBoundColumn()
            c.DataField = ""
            c.DataType = GetType(System.Guid)
            ' Display False hides the column with styling but still renders it, so the task id
            ' stays with each row for item events. Visible False would leave it out of the output.
            c.Display = False
            c.UniqueName = ""
            Return c
        End Function

        ''' <summary>
        ''' Columns appear in the order they are added: the edit button, the task, the second
        ''' template column, the delete button, then the hidden id.
        ''' </summary>
        Private Sub BuildTasksColumns(columns As GridColumnCollection)
            Dim c As GridEditCommandColumn = BuildTasksEditColumn()
            columns.Add(c)
            Dim e As GridTemplateColumn = BuildTasksTaskColumn()
            columns.Add(e)
            Dim g As GridTemplateColumn = BuildTasksColumn2()
            columns.Add(g)
            Dim i As GridButtonColumn = BuildTasksDeleteColumn()
            columns.Add(i)
            Dim o As GridBoundColumn = BuildTasksIdColumn()
            columns.Add(o)
        End Sub

        Private Sub ConfigureTasksTableView(view As GridTableView)
            ' With RetrieveAllDataFields off, the grid keeps only the fields its columns use. A
            ' handler that needs another field from the row needs a column bound to it.
            view.RetrieveAllDataFields = False
            ' InPlace puts the edit template controls inside the row itself rather than in a
            ' separate edit form.
            view.EditMode = GridEditMode.InPlace
            BuildTasksColumns(view.Columns)
        End Sub

        Private Function BuildGridTasks() As RadGrid
            Dim c As New RadGrid()
            gridTasks = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = "gridTasks"
            ' AutoGenerateColumns is off, so only the columns added in ConfigureTasksTableView
            ' appear, whatever fields the data source has.
            c.AutoGenerateColumns = False
            ConfigureTasksGridClientSettings(c.ClientSettings)
            ConfigureTasksTableView(c.MasterTableView)
            AddHandler c.ItemCommand, AddressOf gridTasks_ItemCommand
            AddHandler c.ItemDataBound, AddressOf gridTasks_ItemDataBound
            AddHandler c.NeedDataSource, AddressOf gridTasks_NeedDataSource
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 33709
            e(3) = 2614
            e(4) = False
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildTasksPageLiteral6() As LiteralControl
            Dim c As New LiteralControl("")
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 36323
            e(3) = 14
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildPageViewTasks() As RadPageView
            Dim c As New RadPageView()
            pv3 = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = "pv3"
            Dim e As LiteralControl = BuildTasksPageLiteral1()
            Dim g As IParserAccessor = c
            g.AddParsedSubObject(e)
            Dim i As LiteralControl = BuildTasksPageLiteral2()
            g.AddParsedSubObject(i)
            Dim o As LinkButton = BuildLinkButton1()
            g.AddParsedSubObject(o)
            Dim p As LiteralControl = BuildTasksPageLiteral3()
            g.AddParsedSubObject(p)
            Dim s As ImageButton = BuildBtnNew2()
            g.AddParsedSubObject(s)
            Dim w As LiteralControl = BuildTasksPageLiteral4()
            g.AddParsedSubObject(w)
            ' Within the tasks tab, the task combo follows the add button and comes before the
            ' tasks grid. The order of these calls is the order on the page.
            Dim taskCombo As RadComboBox = BuildCbWorkorderItemTasks()
            g.AddParsedSubObject(taskCombo)
            Dim by As LiteralControl = BuildTasksPageLiteral5()
            g.AddParsedSubObject(by)
            Dim cb As RadGrid = BuildGridTasks()
            g.AddParsedSubObject(cb)
            Dim cp As LiteralControl = BuildTasksPageLiteral6()
            g.AddParsedSubObject(cp)
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = c
            traceData(2) = 33065
            traceData(3) = 3294
            traceData(4) = False
            SetTraceData(traceData)
            Return c
        End Function

        Private Function BuildMultiPageLiteral2() As LiteralControl
            Dim c As New LiteralControl("")
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 36359
            e(3) = 14
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildMultiPageLiteral3() As LiteralControl
            Dim c As New LiteralControl("")
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 36386
            e(3) = 14
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

#End Region

#Region "Parts Tab"

        Private Function BuildPartsPageLiteral1() As LiteralControl
            Dim c As New LiteralControl("")
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 36445
            e(3) = 18
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Sub ConfigurePartsGridResizing(resizing As GridResizing)
            resizing.AllowColumnResize = False
        End Sub

        Private Sub ConfigurePartsGridClientSettings(settings As GridClientSettings)
            ConfigurePartsGridResizing(settings.Resizing)
        End Sub

        Private Function BuildPartsCommandLiteral1() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 37084
            e(3) = 30
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildPartsAddButtonLiteral() As LiteralControl
            Dim c As New LiteralControl("")
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 37241
            e(3) = 77
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildPartsAddButton() As LinkButton
            Dim c As New LinkButton()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            c.CommandName = ""
            Dim e As LiteralControl = BuildPartsAddButtonLiteral()
            Dim g As IParserAccessor = c
            ' The literal becomes the link's content, so it supplies the button's visible text.
            g.AddParsedSubObject(e)
            AddHandler c.DataBinding, AddressOf __DataBinding__control305
            Dim i As Object() = New Object(4) {}
            i(0) = c
            i(2) = 37114
            i(3) = 221
            i(4) = False
            SetTraceData(i)
            Return c
        End Function

        ''' <summary>
        ''' Runs each time the parts command item binds. The sender is always the add-part
        ''' LinkButton, since this handler is attached only in BuildPartsAddButton.
        ''' </summary>
        Public Sub __DataBinding__control305(sender As Object, e As System.EventArgs)
            Dim c As LinkButton = CType(sender, LinkButton)
            Dim container As GridItem = CType(c.BindingContainer, GridItem)
            ' The add-part button is hidden while the parts grid has an insert row open, so a
            ' second insert cannot be started on top of the first. Visibility is set only here,
            ' during data binding, so it reflects the insert state as of the last bind; entering
            ' or leaving insert mode without a rebind leaves the button as it was.
            c.Visible = Not gridParts.MasterTableView.IsItemInserted
        End Sub

        Private Function BuildPartsCommandLiteral2() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 37335
            e(3) = 26
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Sub BuildPartsCommandItemTemplate(container As Control)
            Dim c As LiteralControl = BuildPartsCommandLiteral1()
            Dim e As IParserAccessor = container
            e.AddParsedSubObject(c)
            ' A new button is built each time the template is instantiated, so each command item
            ' has its own add button and its own DataBinding handler.
            Dim g As LinkButton = BuildPartsAddButton()
            e.AddParsedSubObject(g)
            Dim i As LiteralControl = BuildPartsCommandLiteral2()
            e.AddParsedSubObject(i)
        End Sub

        Private Sub ConfigurePartsEditColumnHeaderStyle(style As TableItemStyle)
            style.Width = New Unit(16.0R, UnitType.Pixel)
        End Sub

        Private Function BuildPartsEditColumn() As GridEditCommandColumn
            Dim c As New GridEditCommandColumn()
            c.UniqueName = ""
            c.CancelImageUrl = ""
            c.CancelText = ""
            c.EditImageUrl = ""
            c.EditText = ""
            c.UpdateImageUrl = ""
            c.UpdateText = ""
            c.InsertText = ""
            c.InsertImageUrl = ""
            c.ButtonType = GridButtonColumnType.ImageButton
            ConfigurePartsEditColumnHeaderStyle(c.HeaderStyle)
            Return c
        End Function

        Private Function BuildPartsWarehouseItemLiteral1() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 38088
            e(3) = 38
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildPartsWarehouseLabel() As Label
            Dim c As New Label()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 38126
            e(3) = 50
            e(4) = False
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildPartsWarehouseItemLiteral2() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 38176
            e(3) = 34
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Sub BuildPartsWarehouseItemTemplate(container As Control)
            Dim c As LiteralControl = BuildPartsWarehouseItemLiteral1()
            Dim e As IParserAccessor = container
            e.AddParsedSubObject(c)
            Dim g As Label = BuildPartsWarehouseLabel()
            e.AddParsedSubObject(g)
            Dim i As LiteralControl = BuildPartsWarehouseItemLiteral2()
            e.AddParsedSubObject(i)
        End Sub

        Private Function BuildPartsWarehouseEditLiteral1() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 38277
            e(3) = 38
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildPartsWarehouseCombo() As RadComboBox
            Dim c As New RadComboBox()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            ' Changing the warehouse posts back at once, so cbwhs_SelectedIndexChanged runs while
            ' the part row is still in edit mode, before the row is saved.
            c.AutoPostBack = True
            c.MarkFirstMatch = True
            AddHandler c.SelectedIndexChanged, AddressOf cbwhs_SelectedIndexChanged
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 38315
            e(3) = 201
            e(4) = False
            SetTraceData(e)
            Return c
        End Function

        Private Function BuildPartsWarehouseEditLiteral2() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Dim e As Object() = New Object(4) {}
            e(0) = c
            e(2) = 38516
            e(3) = 34
            e(4) = True
            SetTraceData(e)
            Return c
        End Function

        Private Sub BuildPartsWarehouseEditTemplate(container As Control)
            Dim c As LiteralControl = BuildPartsWarehouseEditLiteral1()
            Dim e As IParserAccessor = container
            e.AddParsedSubObject(c)
            Dim g As RadComboBox = BuildPartsWarehouseCombo()
            e.AddParsedSubObject(g)
            Dim i As LiteralControl = BuildPartsWarehouseEditLiteral2()
            e.AddParsedSubObject(i)
        End Sub

#End Region

    End Class
End Namespace
