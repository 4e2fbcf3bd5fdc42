' Builds, in code, the control tree for the parts tab of the work-order edit page and the first
' columns of the labor tracking grid. Small builder methods each create one control, apply the
' page's theme skin and return it. Template methods then add those controls to a container in a
' fixed sequence through IParserAccessor. Column builders feed a column collection, and the order
' in which they are added is the order the grid shows. BuildGridPartRequests stores the new grid
' in the gridPartRequests field and wires its data and command events. BuildPv4 places that grid
' after the parts master grid inside the pv4 page view.
Imports System
Imports System.Security
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports Telerik.Web.UI
Imports GARRATO.GarroNex.BLL
Imports Unit = System.Web.UI.WebControls.Unit

Namespace ASP
Partial Public Class workorderedit_aspx
    Inherits WorkorderEdit
#Region "controls"


#Region "WORKORDER PART REQUESTS"

    ''' <summary>
    ''' Plain literal placed straight into the page view rather than into a grid template, so it
    ''' does not set TemplateControl as the template literals below do.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildPv4Literal4() As LiteralControl
        Dim control1 As New LiteralControl("")
        ' Hands the new control and a fixed argument array to the page inspector trace hook. The
        ' numbers are only passed along and play no part in building the control.
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 43379, 42, True})
        Return control1
    End Function

    ''' <summary>
    ''' Turns off drag-resizing of columns so the part requests grid keeps the widths set by its
    ''' column styles, such as the 16 pixel delete column.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildPartRequestsResizing(ByVal resizing As GridResizing)
        resizing.AllowColumnResize = False
    End Sub

    ''' <summary>
    ''' Client settings are set up only through their Resizing sub-object, so this is the single
    ''' place to change client-side behaviour for this grid.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildPartRequestsClientSettings(ByVal settings As GridClientSettings)
        BuildPartRequestsResizing(settings.Resizing)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildPartRequestsCol1Literal1() As LiteralControl
        Dim control1 As New LiteralControl("")
        ' Controls made inside a grid template are created again for every row, outside the page's
        ' normal parse, so each one is pointed back at this page to resolve paths and resources.
        control1.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 44108, 38, True})
        Return control1
    End Function

    ''' <summary>
    ''' Label that fills the first template column of a part request row. It gets its text from the
    ''' grid's data-bound handling, since nothing here sets it.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildPartRequestsCol1Label() As Label
        Dim control1 As New Label()
        control1.TemplateControl = Me
        ' The stylesheet skin is applied before ID and other properties so that any value set
        ' afterwards overrides the skin's value.
        control1.ApplyStyleSheetSkin(Me)
        control1.ID = ""
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 44146, 50, False})
        Return control1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildPartRequestsCol1Literal2() As LiteralControl
        Dim control1 As New LiteralControl("")
        control1.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 44196, 34, True})
        Return control1
    End Function

    ''' <summary>
    ''' Called once per grid cell when the item template is instantiated. The container is that
    ''' cell, so every row gets its own literal-label-literal trio.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildPartRequestsCol1ItemTemplate(ByVal container As Control)
        Dim literal1 As LiteralControl = BuildPartRequestsCol1Literal1()
        ' AddParsedSubObject appends children in call order, so the three calls below decide the
        ' render order: leading markup, then the label, then closing markup.
        Dim accessor As IParserAccessor = container
        accessor.AddParsedSubObject(literal1)
        Dim label1 As Label = BuildPartRequestsCol1Label()
        accessor.AddParsedSubObject(label1)
        Dim literal2 As LiteralControl = BuildPartRequestsCol1Literal2()
        accessor.AddParsedSubObject(literal2)
    End Sub

    ''' <summary>
    ''' Template column whose cells are built by BuildPartRequestsCol1ItemTemplate. It has no edit
    ''' template, so this column offers no in-place editing.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildPartRequestsCol1() As GridTemplateColumn
        Dim column1 As New GridTemplateColumn()
        ' The second builder argument is Nothing, so no method is given for pulling bound values
        ' back out of the template, and this column yields no values on update.
        column1.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildPartRequestsCol1ItemTemplate), Nothing)
        column1.UniqueName = ""
        column1.HeaderText = ""
        Return column1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildPartRequestsCol2Literal1() As LiteralControl
        Dim control1 As New LiteralControl("")
        control1.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 44450, 38, True})
        Return control1
    End Function

    ''' <summary>
    ''' Second label column, built in the same way as the first. It is kept as a separate method so
    ''' each row gets a fresh label instance for each column.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildPartRequestsCol2Label() As Label
        Dim control1 As New Label()
        control1.TemplateControl = Me
        control1.ApplyStyleSheetSkin(Me)
        control1.ID = ""
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 44488, 51, False})
        Return control1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildPartRequestsCol2Literal2() As LiteralControl
        Dim control1 As New LiteralControl("")
        control1.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 44539, 34, True})
        Return control1
    End Function

    ''' <summary>
    ''' Same literal-label-literal layout as column 1. Keep the add order if markup is changed,
    ''' because the literals wrap the label.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildPartRequestsCol2ItemTemplate(ByVal container As Control)
        Dim literal1 As LiteralControl = BuildPartRequestsCol2Literal1()
        Dim accessor As IParserAccessor = container
        accessor.AddParsedSubObject(literal1)
        Dim label1 As Label = BuildPartRequestsCol2Label()
        accessor.AddParsedSubObject(label1)
        Dim literal2 As LiteralControl = BuildPartRequestsCol2Literal2()
        accessor.AddParsedSubObject(literal2)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildPartRequestsCol2() As GridTemplateColumn
        Dim column1 As New GridTemplateColumn()
        column1.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildPartRequestsCol2ItemTemplate), Nothing)
        column1.UniqueName = ""
        column1.HeaderText = ""
        Return column1
    End Function

    ''' <summary>
    ''' Bound column typed as Decimal, so the grid treats its values as numbers and applies
    ''' DataFormatString to them instead of to raw text.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildPartRequestsCol3() As GridBoundColumn
        Dim column1 As New GridBoundColumn()
        column1.DataField = ""
        column1.UniqueName = ""
        column1.HeaderText = ""
        column1.DataType = GetType(Decimal)
        column1.DataFormatString = ""
        Return column1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildPartRequestsCol4() As GridBoundColumn
        Dim column1 As New GridBoundColumn()
        column1.DataField = ""
        column1.UniqueName = ""
        column1.HeaderText = ""
        column1.DataType = GetType(Decimal)
        column1.DataFormatString = ""
        Return column1
    End Function

    ''' <summary>
    ''' Check box column. The bound field's value is shown as a read-only check box in each row.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildPartRequestsCol5() As GridCheckBoxColumn
        Dim column1 As New GridCheckBoxColumn()
        column1.DataField = ""
        column1.UniqueName = ""
        column1.HeaderText = ""
        Return column1
    End Function

    ''' <summary>
    ''' Bound column with no DataType set, so values are shown through DataFormatString without a
    ''' declared numeric or key type.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildPartRequestsCol6() As GridBoundColumn
        Dim column1 As New GridBoundColumn()
        column1.DataField = ""
        column1.UniqueName = ""
        column1.HeaderText = ""
        column1.DataFormatString = ""
        Return column1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildPartRequestsCol7() As GridBoundColumn
        Dim column1 As New GridBoundColumn()
        column1.DataField = ""
        column1.UniqueName = ""
        column1.HeaderText = ""
        column1.DataFormatString = ""
        Return column1
    End Function

    ''' <summary>
    ''' Fixes the delete column at 16 pixels, enough for its image button, so it does not take up
    ''' table width.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildPartRequestsDeleteHeaderStyle(ByVal style As TableItemStyle)
        style.Width = New Unit(16.0R, UnitType.Pixel)
    End Sub

    ''' <summary>
    ''' Delete column for part requests. Clicking its image posts back and raises the grid's
    ''' ItemCommand with this column's CommandName, which is handled by
    ''' gridPartRequests_ItemCommand.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildPartRequestsDeleteColumn() As GridButtonColumn
        Dim column1 As New GridButtonColumn()
        column1.CommandName = ""
        column1.ImageUrl = ""
        column1.UniqueName = ""
        column1.ButtonType = GridButtonColumnType.ImageButton
        BuildPartRequestsDeleteHeaderStyle(column1.HeaderStyle)
        Return column1
    End Function

    ''' <summary>
    ''' Hidden key column carrying a Guid for each row. It has no header text because it is never
    ''' shown.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildPartRequestsIdColumn() As GridBoundColumn
        Dim column1 As New GridBoundColumn()
        column1.DataField = ""
        column1.DataType = GetType(Guid)
        ' Display False hides the column from view but keeps it in the grid, so its Guid value can
        ' still be read from each row item.
        column1.Display = False
        column1.UniqueName = ""
        Return column1
    End Function

    ''' <summary>
    ''' Columns are added left to right in this order. The delete column comes before the hidden id
    ''' column, so inserting new visible columns after deleteColumn would put them to the right of
    ''' the delete icon.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildPartRequestsColumns(ByVal columns As GridColumnCollection)
        Dim column1 As GridTemplateColumn = BuildPartRequestsCol1()
        columns.Add(column1)
        Dim column2 As GridTemplateColumn = BuildPartRequestsCol2()
        columns.Add(column2)
        Dim column3 As GridBoundColumn = BuildPartRequestsCol3()
        columns.Add(column3)
        Dim column4 As GridBoundColumn = BuildPartRequestsCol4()
        columns.Add(column4)
        Dim column5 As GridCheckBoxColumn = BuildPartRequestsCol5()
        columns.Add(column5)
        Dim column6 As GridBoundColumn = BuildPartRequestsCol6()
        columns.Add(column6)
        Dim column7 As GridBoundColumn = BuildPartRequestsCol7()
        columns.Add(column7)
        Dim deleteColumn As GridButtonColumn = BuildPartRequestsDeleteColumn()
        columns.Add(deleteColumn)
        Dim idColumn As GridBoundColumn = BuildPartRequestsIdColumn()
        columns.Add(idColumn)
    End Sub

    ''' <summary>
    ''' Sets up the master table, the single level of the part requests grid, before its columns are
    ''' added.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildPartRequestsTableView(ByVal tableView As GridTableView)
        ' With RetrieveAllDataFields off, the grid keeps only the data fields its columns
        ' reference rather than every field of the source rows.
        tableView.RetrieveAllDataFields = False
        BuildPartRequestsColumns(tableView.Columns)
    End Sub

    ''' <summary>
    ''' Creates the part requests grid, records it in the page field and wires its events. BuildPv4
    ''' calls it so the grid lands in the parts page view.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildGridPartRequests() As RadGrid
        Dim control1 As New RadGrid()
        ' The field is assigned before the grid is configured, so handlers and later code that use
        ' gridPartRequests refer to this same instance.
        Me.gridPartRequests = control1
        control1.ApplyStyleSheetSkin(Me)
        control1.ID = "gridPartRequests"
        ' Automatic column generation is off, so the grid shows only the columns built by
        ' BuildPartRequestsColumns and not one per data field.
        control1.AutoGenerateColumns = False
        Me.BuildPartRequestsClientSettings(control1.ClientSettings)
        Me.BuildPartRequestsTableView(control1.MasterTableView)
        ' ItemCommand receives button commands from rows, such as the delete column. ItemDataBound
        ' runs once per bound item.
        AddHandler control1.ItemCommand, AddressOf gridPartRequests_ItemCommand
        AddHandler control1.ItemDataBound, AddressOf gridPartRequests_ItemDataBound
        ' NeedDataSource is the event the grid raises whenever it needs rows, for example on first
        ' load or after a rebind. Without this handler the grid would have no data.
        AddHandler control1.NeedDataSource, AddressOf gridPartRequests_NeedDataSource
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 43421, 2774, False})
        Return control1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildPv4Literal5() As LiteralControl
        Dim control1 As New LiteralControl("")
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 46195, 14, True})
        Return control1
    End Function

    ''' <summary>
    ''' Assembles the pv4 page view: the parts master grid first, then the part requests section
    ''' with its label and grid. The page view is also stored in the pv4 field.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildPv4() As RadPageView
        Dim control1 As New RadPageView()
        Me.pv4 = control1
        control1.ApplyStyleSheetSkin(Me)
        control1.ID = "pv4"
        Dim literal1 As LiteralControl = Me.BuildPartsPageLiteral1()
        ' Children are appended in call order and render in that order, so moving a line here
        ' moves that block on the page.
        Dim accessor As IParserAccessor = control1
        accessor.AddParsedSubObject(literal1)
        ' The parts master grid comes before the part requests literals, label and grid, so the
        ' part requests section renders under it.
        Dim partsGrid As RadGrid = Me.gridPartsMaster()
        accessor.AddParsedSubObject(partsGrid)
        Dim literal2 As LiteralControl = Me.BuildPartRequestsLiteralStart()
        accessor.AddParsedSubObject(literal2)
        Dim literal3 As LiteralControl = Me.BuildPartRequestsLiteralEnd()
        accessor.AddParsedSubObject(literal3)
        Dim label1 As Label = Me.BuildLabelPartRequests()
        accessor.AddParsedSubObject(label1)
        Dim literal4 As LiteralControl = Me.BuildPv4Literal4()
        accessor.AddParsedSubObject(literal4)
        ' Built last among the content controls so the part requests grid sits between the part
        ' requests label and the closing literal.
        Dim partRequestsGrid As RadGrid = Me.BuildGridPartRequests()
        accessor.AddParsedSubObject(partRequestsGrid)
        Dim literal5 As LiteralControl = Me.BuildPv4Literal5()
        accessor.AddParsedSubObject(literal5)
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 36400, 9831, False})
        Return control1
    End Function

    ''' <summary>
    ''' Literals built here sit between page views, outside any grid template, so, like the pv4
    ''' literals, they do not set TemplateControl.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildPageViewsLiteral1() As LiteralControl
        Dim control1 As New LiteralControl("")
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 46231, 14, True})
        Return control1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildPageViewsLiteral2() As LiteralControl
        Dim control1 As New LiteralControl("")
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 46290, 18, True})
        Return control1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildPageViewsLiteral3() As LiteralControl
        Dim control1 As New LiteralControl("")
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 46321, 18, True})
        Return control1
    End Function

#End Region 'WORKORDER PART REQUESTS


#Region "workorder labor tracking"

    ''' <summary>
    ''' Same setting as the part requests grid: labor columns cannot be resized by dragging.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildLaborResizing(ByVal resizing As GridResizing)
        resizing.AllowColumnResize = False
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildLaborClientSettings(ByVal settings As GridClientSettings)
        BuildLaborResizing(settings.Resizing)
    End Sub

    ''' <summary>
    ''' Leading markup for the labor grid's command item template, which holds the add button.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLaborCommandLiteral1() As LiteralControl
        Dim control1 As New LiteralControl("")
        control1.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 46956, 30, True})
        Return control1
    End Function

    ''' <summary>
    ''' Text content of the add link button. As a child of the button rather than a template root,
    ''' it is not given a TemplateControl.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLaborAddButtonText() As LiteralControl
        Dim control1 As New LiteralControl("")
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 47113, 77, True})
        Return control1
    End Function

    ''' <summary>
    ''' Add link button for labor rows. Its CommandName bubbles up as a grid ItemCommand when
    ''' clicked, and its visibility is set on each data bind by __DataBinding__control400.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLaborAddButton() As LinkButton
        Dim control1 As New LinkButton()
        control1.TemplateControl = Me
        control1.ApplyStyleSheetSkin(Me)
        control1.ID = ""
        control1.CommandName = ""
        Dim literal1 As LiteralControl = BuildLaborAddButtonText()
        Dim accessor As IParserAccessor = control1
        accessor.AddParsedSubObject(literal1)
        ' The DataBinding handler is attached here so visibility is worked out again every time
        ' the command item binds, not once at build time.
        AddHandler control1.DataBinding, AddressOf __DataBinding__control400
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 46986, 221, False})
        Return control1
    End Function

    ''' <summary>
    ''' Runs when the add button data-binds. It hides the button while the labor grid shows its
    ''' insert form and shows it otherwise. For example, when IsItemInserted is True, Visible
    ''' becomes False, so a second insert cannot be started.
    ''' </summary>
    Public Sub __DataBinding__control400(ByVal sender As Object, ByVal e As EventArgs)
        Dim control1 As LinkButton = CType(sender, LinkButton)
        Dim container As GridItem = CType(control1.BindingContainer, GridItem)
        control1.Visible = Not gridLabor.MasterTableView.IsItemInserted
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildLaborCommandLiteral2() As LiteralControl
        Dim control1 As New LiteralControl("")
        control1.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 47207, 26, True})
        Return control1
    End Function

    ''' <summary>
    ''' Command item layout: literal, add button, literal, appended in that order into the given
    ''' container.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildLaborCommandItemTemplate(ByVal container As Control)
        Dim literal1 As LiteralControl = BuildLaborCommandLiteral1()
        Dim accessor As IParserAccessor = container
        accessor.AddParsedSubObject(literal1)
        Dim button1 As LinkButton = BuildLaborAddButton()
        accessor.AddParsedSubObject(button1)
        Dim literal2 As LiteralControl = BuildLaborCommandLiteral2()
        accessor.AddParsedSubObject(literal2)
    End Sub

    ''' <summary>
    ''' Sets up the edit form's own edit column. It holds the same values as BuildLaborEditColumn
    ''' but is a separate object, so a change to one must be copied to the other for edit buttons to
    ''' look the same in both places.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildLaborEditFormEditColumn(ByVal column1 As GridEditCommandColumn)
        column1.UniqueName = ""
        column1.CancelImageUrl = ""
        column1.CancelText = ""
        column1.EditImageUrl = ""
        column1.EditText = ""
        column1.UpdateImageUrl = ""
        column1.UpdateText = ""
        column1.InsertText = ""
        column1.InsertImageUrl = ""
        ' Image buttons are used for edit, update, cancel and insert, so the ImageUrl settings
        ' above decide what shows, not the Text values.
        column1.ButtonType = GridButtonColumnType.ImageButton
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildLaborEditFormSettings(ByVal settings As GridEditFormSettings)
        BuildLaborEditFormEditColumn(settings.EditColumn)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildLaborEditHeaderStyle(ByVal style As TableItemStyle)
        style.Width = New Unit(16.0R, UnitType.Pixel)
    End Sub

    ''' <summary>
    ''' Edit command column for labor rows. It switches a row into edit mode, where template columns
    ''' show their edit templates instead of their item templates.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLaborEditColumn() As GridEditCommandColumn
        Dim column1 As New GridEditCommandColumn()
        column1.UniqueName = ""
        column1.CancelImageUrl = ""
        column1.CancelText = ""
        column1.EditImageUrl = ""
        column1.EditText = ""
        column1.UpdateImageUrl = ""
        column1.UpdateText = ""
        column1.InsertText = ""
        column1.InsertImageUrl = ""
        column1.ButtonType = GridButtonColumnType.ImageButton
        ' Header width fixed at 16 pixels to match the single image button, like the part requests
        ' delete column.
        BuildLaborEditHeaderStyle(column1.HeaderStyle)
        Return column1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLaborCol1Literal1() As LiteralControl
        Dim control1 As New LiteralControl("")
        control1.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 48445, 38, True})
        Return control1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLaborCol1Label() As Label
        Dim control1 As New Label()
        control1.TemplateControl = Me
        control1.ApplyStyleSheetSkin(Me)
        control1.ID = ""
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 48483, 51, False})
        Return control1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLaborCol1Literal2() As LiteralControl
        Dim control1 As New LiteralControl("")
        control1.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 48534, 34, True})
        Return control1
    End Function

    ''' <summary>
    ''' Read-only view of labor column 1: a label between two literals, built freshly for each row.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildLaborCol1ItemTemplate(ByVal container As Control)
        Dim literal1 As LiteralControl = BuildLaborCol1Literal1()
        Dim accessor As IParserAccessor = container
        accessor.AddParsedSubObject(literal1)
        Dim label1 As Label = BuildLaborCol1Label()
        accessor.AddParsedSubObject(label1)
        Dim literal2 As LiteralControl = BuildLaborCol1Literal2()
        accessor.AddParsedSubObject(literal2)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildLaborCol1EditLiteral1() As LiteralControl
        Dim control1 As New LiteralControl("")
        control1.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 48635, 38, True})
        Return control1
    End Function

    ''' <summary>
    ''' Combo box shown in place of the label when a labor row is edited or inserted.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLaborCol1Combo() As RadComboBox
        Dim control1 As New RadComboBox()
        control1.TemplateControl = Me
        control1.ApplyStyleSheetSkin(Me)
        control1.ID = ""
        ' MarkFirstMatch highlights the first item that matches as the user types.
        control1.MarkFirstMatch = True
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 48673, 130, False})
        Return control1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLaborCol1EditLiteral2() As LiteralControl
        Dim control1 As New LiteralControl("")
        control1.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 48803, 34, True})
        Return control1
    End Function

    ''' <summary>
    ''' Edit-mode layout for column 1. It mirrors the item template but puts the combo box where the
    ''' label was.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildLaborCol1EditItemTemplate(ByVal container As Control)
        Dim literal1 As LiteralControl = BuildLaborCol1EditLiteral1()
        Dim accessor As IParserAccessor = container
        accessor.AddParsedSubObject(literal1)
        Dim combo1 As RadComboBox = BuildLaborCol1Combo()
        accessor.AddParsedSubObject(combo1)
        Dim literal2 As LiteralControl = BuildLaborCol1EditLiteral2()
        accessor.AddParsedSubObject(literal2)
    End Sub

    ''' <summary>
    ''' Shows a label in normal rows and a combo box in edit or insert rows. With Nothing as the
    ''' extract method, the combo's selection is not gathered automatically into the grid's edited
    ''' values.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLaborCol1() As GridTemplateColumn
        Dim column1 As New GridTemplateColumn()
        column1.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLaborCol1ItemTemplate), Nothing)
        column1.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLaborCol1EditItemTemplate), Nothing)
        column1.UniqueName = ""
        column1.HeaderText = ""
        Return column1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLaborCol2Literal1() As LiteralControl
        Dim control1 As New LiteralControl("")
        control1.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 49075, 38, True})
        Return control1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLaborCol2Label() As Label
        Dim control1 As New Label()
        control1.TemplateControl = Me
        control1.ApplyStyleSheetSkin(Me)
        control1.ID = ""
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 49113, 50, False})
        Return control1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLaborCol2Literal2() As LiteralControl
        Dim control1 As New LiteralControl("")
        control1.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 49163, 34, True})
        Return control1
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildLaborCol2ItemTemplate(ByVal container As Control)
        Dim literal1 As LiteralControl = BuildLaborCol2Literal1()
        Dim accessor As IParserAccessor = container
        accessor.AddParsedSubObject(literal1)
        Dim label1 As Label = BuildLaborCol2Label()
        accessor.AddParsedSubObject(label1)
        Dim literal2 As LiteralControl = BuildLaborCol2Literal2()
        accessor.AddParsedSubObject(literal2)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildLaborCol2EditLiteral1() As LiteralControl
        Dim control1 As New LiteralControl("")
        control1.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 49264, 38, True})
        Return control1
    End Function

    ''' <summary>
    ''' Column 2 edit combo, built like column 1's, with first-match marking on.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLaborCol2Combo() As RadComboBox
        Dim control1 As New RadComboBox()
        control1.TemplateControl = Me
        control1.ApplyStyleSheetSkin(Me)
        control1.ID = ""
        control1.MarkFirstMatch = True
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 49302, 129, False})
        Return control1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLaborCol2EditLiteral2() As LiteralControl
        Dim control1 As New LiteralControl("")
        control1.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 49431, 34, True})
        Return control1
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildLaborCol2EditItemTemplate(ByVal container As Control)
        Dim literal1 As LiteralControl = BuildLaborCol2EditLiteral1()
        Dim accessor As IParserAccessor = container
        accessor.AddParsedSubObject(literal1)
        Dim combo1 As RadComboBox = BuildLaborCol2Combo()
        accessor.AddParsedSubObject(combo1)
        Dim literal2 As LiteralControl = BuildLaborCol2EditLiteral2()
        accessor.AddParsedSubObject(literal2)
    End Sub

    ''' <summary>
    ''' Same pairing as column 1: the item template shows a label and the edit template shows a
    ''' combo box, and neither template extracts values.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLaborCol2() As GridTemplateColumn
        Dim column1 As New GridTemplateColumn()
        column1.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLaborCol2ItemTemplate), Nothing)
        column1.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLaborCol2EditItemTemplate), Nothing)
        column1.UniqueName = ""
        column1.HeaderText = ""
        Return column1
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLaborCol3Literal1() As LiteralControl
        Dim control1 As New LiteralControl("")
        control1.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 49702, 38, True})
        Return control1
    End Function

    ''' <summary>
    ''' Label for labor column 3, set up like the other template labels: owned by this page and
    ''' skinned before its ID is set.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLaborCol3Label() As Label
        Dim control1 As New Label()
        control1.TemplateControl = Me
        control1.ApplyStyleSheetSkin(Me)
        control1.ID = ""
        Me.__PageInspector_SetTraceData(New Object() {control1, Nothing, 49740, 51, False})
        Return control1
    End Function

#End Region

#End Region

End Class
End Namespace
