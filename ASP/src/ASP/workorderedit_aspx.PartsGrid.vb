' Builds the work order's parts grid entirely in code as a Telerik RadGrid, together with the
' caption label and literal fragments for part requests. gridPartsMaster creates the grid and
' stores it in gridParts. It then sets client settings and the master table view, whose columns
' BuildGridPartColumns adds in a fixed order, and wires the grid's data and command events. Each
' template column passes two builder methods as delegates. They emit a padding literal, one
' control with a fixed ID and a closing literal, so row-binding code can find that control by ID.
' Display templates use labels; edit templates use combo boxes or a text box, some posting back to
' change handlers.
Option Strict On
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
Partial Public Class workorderedit_aspx
    Inherits WorkorderEdit

#Region "Parts grid related"

#Region "Column Builder"

    ''' <summary>
    ''' The grid calls the two builder delegates each time it instantiates the display or edit
    ''' template for a row. Nothing is passed as the value-extraction delegate, so edited values are
    ''' not pulled out automatically and must be read from the controls by ID.
    ''' </summary>
    Private Function GetPartWarehouseColumn() As GridTemplateColumn
        Dim acol As New GridTemplateColumn
        'item 
        acol.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildPartsWarehouseItemTemplate, Nothing)
        'edititem
        acol.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildPartsWarehouseEditTemplate, Nothing)
        ' UniqueName and HeaderText share one resource value, and UniqueName is the key used to
        ' look up this column's cells, so changing that resource changes the lookup key as well as
        ' the header.
        acol.UniqueName = GridPartsResource.Warehouse
        acol.HeaderText = GridPartsResource.Warehouse
        Return acol
    End Function

    Private Function GetPartSerialNumberColumn() As GridTemplateColumn
        Dim acol As New GridTemplateColumn
        'item 
        acol.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildPartSerialNumberColumnControlsItem, Nothing)
        'edititem
        acol.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildPartSerialNumberColumnControlsEditItem, Nothing)
        acol.UniqueName = GridPartsResource.SerialNumber
        acol.HeaderText = GridPartsResource.SerialNumber
        Return acol
    End Function
    ''' <summary>
    ''' Adds the padding literal, the label and the closing literal in that order, so the label sits
    ''' between the two markup fragments. The label gets no text here; it is found by its ID and
    ''' filled for each row elsewhere.
    ''' </summary>
    Private Sub BuildPartSerialNumberColumnControlsItem(ByVal ControlToBuild As System.Web.UI.Control)

        With CType(ControlToBuild, System.Web.UI.IParserAccessor)

            Dim lit As New LiteralControl(Strings.TemplateControlCellPadding)
            lit.TemplateControl = Me
            .AddParsedSubObject(lit)
            Dim ctl As New Label

            ctl.TemplateControl = Me
            'all this is necessary to help convince the WebControl to do all of it's lookup magic automatically as if it were not inside a template
            '(not enough to just skin it, it still will not hook into table lookups unless you do everything here that it does there otherwise)
            ctl.ApplyStyleSheetSkin(Page)
            ' Each grid row is its own naming container, so this same ID repeats safely across
            ' rows, and FindControl on a row returns that row's label.
            ctl.ID = GidLabelPartSerialNumber

            .AddParsedSubObject(ctl)
            Dim litEnd As New LiteralControl(Strings.TemplateControlCellPaddingEnd)
            litEnd.TemplateControl = Me
            .AddParsedSubObject(litEnd)

        End With
    End Sub

    ''' <summary>
    ''' The edit layout swaps the label for a combo box that has no items at build time. Changing
    ''' its selection posts back at once and raises cbsn_SelectedIndexChanged.
    ''' </summary>
    Private Sub BuildPartSerialNumberColumnControlsEditItem(ByVal ControlToBuild As System.Web.UI.Control)
        With CType(ControlToBuild, System.Web.UI.IParserAccessor)

            Dim lit As New LiteralControl(Strings.TemplateControlCellPadding)
            lit.TemplateControl = Me
            .AddParsedSubObject(lit)
            Dim ctl As New RadComboBox
            ctl.TemplateControl = Me
            ctl.ApplyStyleSheetSkin(Page)
            ctl.ID = gidEditControlPartSerialNumber
            ctl.AutoPostBack = True
            ' With MarkFirstMatch set, text typed into the combo highlights the first item that
            ' matches it.
            ctl.MarkFirstMatch = True
            ' The handler is attached to each new control instance as the template is built. The
            ' event is raised only if the edit form is rebuilt with this ID on the postback.
            AddHandler ctl.SelectedIndexChanged, AddressOf cbsn_SelectedIndexChanged

            .AddParsedSubObject(ctl)
            Dim litEnd As New LiteralControl(Strings.TemplateControlCellPaddingEnd)
            litEnd.TemplateControl = Me
            .AddParsedSubObject(litEnd)
        End With
    End Sub

    ''' <summary>
    ''' Binds the category field directly and shows it as a check box instead of text, so no
    ''' template or row-binding step is needed.
    ''' </summary>
    Private Function GetPartCategoryColumn() As GridCheckBoxColumn
        Dim acol As New GridCheckBoxColumn
        acol.DataField = GridPartsResource.Category
        acol.UniqueName = GridPartsResource.Category
        acol.HeaderText = GridPartsResource.Category
        Return acol
    End Function
    ''' <summary>
    ''' Declaring the type as Decimal lets the grid treat the value as a number, and the format
    ''' string controls how it is rendered in the cell.
    ''' </summary>
    Private Function GetPartsContractItemPriceColumn() As GridBoundColumn
        Dim acol As New GridBoundColumn
        acol.DataField = GridPartsResource.ContractItemPrice

        acol.UniqueName = GridPartsResource.ContractItemPrice
        acol.HeaderText = GridPartsResource.ContractItemPrice

        acol.DataType = GetType(Decimal)
        acol.DataFormatString = Strings.ContractItemPriceFormat

        Return acol
    End Function

    ''' <summary>
    ''' Shows the per-quantity price as a bound decimal column with its own format string.
    ''' </summary>
    Private Function GetPartPricePerQtyColumn() As GridBoundColumn
        Dim acol As New GridBoundColumn
        acol.DataField = GridPartsResource.PricePerQty

        acol.UniqueName = GridPartsResource.PricePerQty
        acol.HeaderText = GridPartsResource.PricePerQty

        acol.DataType = GetType(Decimal)
        acol.DataFormatString = Strings.PricePerQtyFormat

        Return acol
    End Function
    ''' <summary>
    ''' Shows the note as plain bound text, with no type or format set.
    ''' </summary>
    Private Function GetPartNoteColumn() As GridBoundColumn
        Dim acol As New GridBoundColumn
        acol.DataField = GridPartsResource.Note

        acol.UniqueName = GridPartsResource.Note
        acol.HeaderText = GridPartsResource.Note

        Return acol
    End Function

    ''' <summary>
    ''' Shows the cost as a bound decimal column formatted with its own format string.
    ''' </summary>
    Private Function GetPartCostColumn() As GridBoundColumn
        Dim acol As New GridBoundColumn
        acol.DataField = GridPartsResource.Cost

        acol.UniqueName = GridPartsResource.Cost
        acol.HeaderText = GridPartsResource.Cost

        acol.DataType = GetType(Decimal)
        acol.DataFormatString = Strings.CostFormat

        Return acol
    End Function
    ''' <summary>
    ''' Quantity uses templates, not a bound column, so it can show a label for display and an
    ''' editable text box plus an error label when editing.
    ''' </summary>
    Private Function GetPartQtyColumn() As GridTemplateColumn
        Dim acol As New GridTemplateColumn
        'item 
        acol.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildPartQtyColumnControlsItem, Nothing)
        'edititem
        acol.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildPartQtyColumnControlsEditItem, Nothing)
        acol.UniqueName = GridPartsResource.Qty
        acol.HeaderText = GridPartsResource.Qty
        Return acol
    End Function
    Private Sub BuildPartQtyColumnControlsItem(ByVal ControlToBuild As System.Web.UI.Control)

        With CType(ControlToBuild, System.Web.UI.IParserAccessor)

            Dim lit As New LiteralControl(Strings.TemplateControlCellPadding)
            lit.TemplateControl = Me
            .AddParsedSubObject(lit)
            Dim ctl As New Label

            ctl.TemplateControl = Me
            'all this is necessary to help convince the WebControl to do all of it's lookup magic automatically as if it were not inside a template
            '(not enough to just skin it, it still will not hook into table lookups unless you do everything here that it does there otherwise)
            ctl.ApplyStyleSheetSkin(Page)
            ctl.ID = GidLabelPartQty

            .AddParsedSubObject(ctl)
            Dim litEnd As New LiteralControl(Strings.TemplateControlCellPaddingEnd)
            litEnd.TemplateControl = Me
            .AddParsedSubObject(litEnd)

        End With
    End Sub

    ''' <summary>
    ''' Builds the edit cell in five parts: padding, a half-width text box, more padding, a hidden
    ''' error label, and the closing literal. Editing the text posts back and raises
    ''' tbqty_TextChanged.
    ''' </summary>
    Private Sub BuildPartQtyColumnControlsEditItem(ByVal ControlToBuild As System.Web.UI.Control)
        With CType(ControlToBuild, System.Web.UI.IParserAccessor)

            Dim lit As New LiteralControl(Strings.TemplateControlCellPadding)
            lit.TemplateControl = Me
            .AddParsedSubObject(lit)
            Dim ctl As New TextBox
            ctl.TemplateControl = Me
            ctl.ApplyStyleSheetSkin(Page)
            ctl.ID = gidEditControlPartQty
            ctl.Width = New Unit(50, UnitType.Percentage)
            ctl.AutoPostBack = True
            AddHandler ctl.TextChanged, AddressOf tbqty_TextChanged

            .AddParsedSubObject(ctl)

            ' This second padding literal separates the text box from the error label that follows
            ' it.
            Dim litMiddle As New LiteralControl(Strings.TemplateControlCellPadding)
            litMiddle.TemplateControl = Me
            .AddParsedSubObject(litMiddle)

            'error label, shown when the quantity is not valid
            Dim lblError As New Label
            lblError.TemplateControl = Me
            lblError.ApplyStyleSheetSkin(Page)
            lblError.ID = GidLabelPartQtyError
            lblError.ForeColor = System.Drawing.Color.Red
            lblError.Font.Bold = True
            ' While hidden the label renders nothing; it appears only after other code sets
            ' Visible to True for that row.
            lblError.Visible = False

            .AddParsedSubObject(lblError)

            Dim litEnd As New LiteralControl(Strings.TemplateControlCellPaddingEnd)
            litEnd.TemplateControl = Me
            .AddParsedSubObject(litEnd)
        End With
    End Sub

    ''' <summary>
    ''' Status uses the same label and combo box pattern as the serial number column.
    ''' </summary>
    Private Function GetPartStatusColumn() As GridTemplateColumn
        Dim acol As New GridTemplateColumn
        'item 
        acol.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildPartStatusColumnControlsItem, Nothing)
        'edititem
        acol.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildPartStatusColumnControlsEditItem, Nothing)
        acol.UniqueName = GridPartsResource.Status
        acol.HeaderText = GridPartsResource.Status
        Return acol
    End Function
    Private Sub BuildPartStatusColumnControlsItem(ByVal ControlToBuild As System.Web.UI.Control)

        With CType(ControlToBuild, System.Web.UI.IParserAccessor)

            Dim lit As New LiteralControl(Strings.TemplateControlCellPadding)
            lit.TemplateControl = Me
            .AddParsedSubObject(lit)
            Dim ctl As New Label

            ctl.TemplateControl = Me
            'all this is necessary to help convince the WebControl to do all of it's lookup magic automatically as if it were not inside a template
            '(not enough to just skin it, it still will not hook into table lookups unless you do everything here that it does there otherwise)
            ctl.ApplyStyleSheetSkin(Page)
            ctl.ID = GidLabelPartStatus

            .AddParsedSubObject(ctl)
            Dim litEnd As New LiteralControl(Strings.TemplateControlCellPaddingEnd)
            litEnd.TemplateControl = Me
            .AddParsedSubObject(litEnd)

        End With
    End Sub

    ''' <summary>
    ''' Unlike the serial number and part number combos, this one has no AutoPostBack and no
    ''' handler. Its selection is only sent to the server when the edit form itself is submitted.
    ''' </summary>
    Private Sub BuildPartStatusColumnControlsEditItem(ByVal ControlToBuild As System.Web.UI.Control)
        With CType(ControlToBuild, System.Web.UI.IParserAccessor)

            Dim lit As New LiteralControl(Strings.TemplateControlCellPadding)
            lit.TemplateControl = Me
            .AddParsedSubObject(lit)
            Dim ctl As New RadComboBox
            ctl.TemplateControl = Me
            ctl.ApplyStyleSheetSkin(Page)
            ctl.ID = gidEditControlPartStatus
            ctl.MarkFirstMatch = True

            .AddParsedSubObject(ctl)
            Dim litEnd As New LiteralControl(Strings.TemplateControlCellPaddingEnd)
            litEnd.TemplateControl = Me
            .AddParsedSubObject(litEnd)
        End With
    End Sub

    ''' <summary>
    ''' Part number uses a label for display and a combo box for editing, built by the two methods
    ''' below.
    ''' </summary>
    Private Function GetPartPartNumberColumn() As GridTemplateColumn
        Dim acol As New GridTemplateColumn
        'item 
        acol.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildPartPartNumberColumnControlsItem, Nothing)
        'edititem
        acol.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildPartPartNumberColumnControlsEditItem, Nothing)
        acol.UniqueName = GridPartsResource.PartNumber
        acol.HeaderText = GridPartsResource.PartNumber
        Return acol
    End Function
    Private Sub BuildPartPartNumberColumnControlsItem(ByVal ControlToBuild As System.Web.UI.Control)

        With CType(ControlToBuild, System.Web.UI.IParserAccessor)

            Dim lit As New LiteralControl(Strings.TemplateControlCellPadding)
            lit.TemplateControl = Me
            .AddParsedSubObject(lit)
            Dim ctl As New Label

            ctl.TemplateControl = Me
            'all this is necessary to help convince the WebControl to do all of it's lookup magic automatically as if it were not inside a template
            '(not enough to just skin it, it still will not hook into table lookups unless you do everything here that it does there otherwise)
            ctl.ApplyStyleSheetSkin(Page)
            ctl.ID = GidlabelPartNumberText

            .AddParsedSubObject(ctl)
            Dim litEnd As New LiteralControl(Strings.TemplateControlCellPaddingEnd)
            litEnd.TemplateControl = Me
            .AddParsedSubObject(litEnd)

        End With
    End Sub

    ''' <summary>
    ''' Choosing a part posts back immediately and raises cbpart_SelectedIndexChanged.
    ''' </summary>
    Private Sub BuildPartPartNumberColumnControlsEditItem(ByVal ControlToBuild As System.Web.UI.Control)
        With CType(ControlToBuild, System.Web.UI.IParserAccessor)

            Dim lit As New LiteralControl(Strings.TemplateControlCellPadding)
            lit.TemplateControl = Me
            .AddParsedSubObject(lit)
            Dim ctl As New RadComboBox
            ctl.TemplateControl = Me
            ctl.ApplyStyleSheetSkin(Page)
            ctl.ID = gidEditControlPartPartNumber
            ctl.AutoPostBack = True

            ctl.MarkFirstMatch = True
            AddHandler ctl.SelectedIndexChanged, AddressOf cbpart_SelectedIndexChanged

            .AddParsedSubObject(ctl)
            Dim litEnd As New LiteralControl(Strings.TemplateControlCellPaddingEnd)
            litEnd.TemplateControl = Me
            .AddParsedSubObject(litEnd)
        End With
    End Sub

    ''' <summary>
    ''' Fixes the header width at 16 pixels, a narrow column sized for the single remove image.
    ''' </summary>
    Private Sub SetPartRemoveHeaderStyle(ByVal style As TableItemStyle)
        style.Width = New Unit(16, UnitType.Pixel)
    End Sub

    ''' <summary>
    ''' Renders an image button in each row. A click raises the grid's ItemCommand event with
    ''' Strings.DeleteCommand as the command name, which gridPartsMaster routes to
    ''' gridParts_ItemCommand.
    ''' </summary>
    Private Function GetPartRemoveColumn() As GridButtonColumn
        Dim acol As New GridButtonColumn
        acol.CommandName = Strings.DeleteCommand
        acol.ImageUrl = Strings.RemoveImageUrl
        acol.UniqueName = Strings.RemoveColumn
        acol.ButtonType = GridButtonColumnType.ImageButton
        SetPartRemoveHeaderStyle(acol.HeaderStyle)
        Return acol
    End Function

    ''' <summary>
    ''' Display False hides the column from view but keeps it in the grid's column set, so server
    ''' code can still read each row's Guid by this UniqueName.
    ''' </summary>
    Private Function GetPartGuidColumn() As GridBoundColumn
        Dim acol As New GridBoundColumn
        acol.DataField = GridPartsResource.ID
        acol.DataType = GetType(System.Guid)
        acol.Display = False
        acol.UniqueName = GridPartsResource.ID
        Return acol
    End Function

#End Region

#Region "Grid builder"
    ''' <summary>
    ''' The order of the Add calls is the left-to-right column order. For example, the edit command
    ''' column comes first, Warehouse second, and the remove and hidden ID columns come last.
    ''' </summary>
    Private Sub BuildGridPartColumns(ByVal Cols As GridColumnCollection)

        Dim acol As GridEditCommandColumn = Me.BuildPartsEditColumn
        Cols.Add(acol)

        Cols.Add(GetPartWarehouseColumn)
        Cols.Add(GetPartSerialNumberColumn)

        Cols.Add(GetPartsContractItemPriceColumn)

        Cols.Add(GetPartNoteColumn)

        Cols.Add(GetPartPartNumberColumn)

        Cols.Add(GetPartStatusColumn)

        Cols.Add(GetPartQtyColumn)

        Cols.Add(GetPartCategoryColumn)

        Cols.Add(GetPartPricePerQtyColumn)

        Cols.Add(GetPartCostColumn)

        'grid command column
        Cols.Add(GetPartRemoveColumn)
        'hidden id column
        Cols.Add(GetPartGuidColumn)

    End Sub

    ''' <summary>
    ''' Configures the master table view; the parts grid has no other table views.
    ''' </summary>
    Private Sub BuildGridPartsSettings(ByVal ts As GridTableView)

        ts.CommandItemTemplate = New CompiledTemplateBuilder(AddressOf BuildPartsCommandItemTemplate)
        ' With this False, the grid keeps only the data fields its columns name. Template columns
        ' name no field, so their labels are filled by code.
        ts.RetrieveAllDataFields = False

        ' EditForms opens an edit form for the row. That form uses the EditItemTemplate of each
        ' template column, which is where the combo boxes and quantity text box come from.
        ts.EditMode = GridEditMode.EditForms

        ' The command item row, built by BuildPartsCommandItemTemplate, is placed below the data
        ' rows.
        ts.CommandItemDisplay = GridCommandItemDisplay.Bottom

        BuildGridPartColumns(ts.Columns)

    End Sub
    ''' <summary>
    ''' Each call creates a new grid and overwrites gridParts with it before configuring it. Code
    ''' that reads gridParts therefore works with this latest instance.
    ''' </summary>
    Private Function gridPartsMaster() As RadGrid
        'Create Grids and boilerplate settings
        Dim grid As New RadGrid
        gridParts = grid

        grid.ApplyStyleSheetSkin(Page)
        grid.ID = GidControlParts
        ' Turning off auto-generation means only the columns from BuildGridPartColumns appear,
        ' instead of one column per field in the data source.
        grid.AutoGenerateColumns = False

        'blank horizontal align to avoid default left and right messing with actual alignment.  
        grid.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.NotSet

        'settings but not mastertableview
        ConfigurePartsGridClientSettings(grid.ClientSettings)

        'columns and such for mastertableview
        BuildGridPartsSettings(grid.MasterTableView)

        ' NeedDataSource is raised whenever the grid needs data, such as a first load or a rebind.
        ' The other handlers run for row commands, for each bound row, and for inserts.
        AddHandler grid.NeedDataSource, AddressOf gridParts_NeedDataSource
        AddHandler grid.ItemCommand, AddressOf gridParts_ItemCommand
        AddHandler grid.ItemDataBound, AddressOf gridParts_ItemDataBound

        AddHandler grid.InsertCommand, AddressOf gridParts_InsertCommand

        Return grid
    End Function

#End Region

#End Region


#Region "Labels"
    ''' <summary>
    ''' Returns the opening literal of a start and end pair. BuildPartRequestsLiteralEnd supplies
    ''' the matching closing literal.
    ''' </summary>
    Private Function BuildPartRequestsLiteralStart() As System.Web.UI.LiteralControl
        Dim lit As New LiteralControl(Strings.PartRequestsStart)
        Return lit
    End Function

    ''' <summary>
    ''' Returns the closing literal that pairs with BuildPartRequestsLiteralStart.
    ''' </summary>
    Private Function BuildPartRequestsLiteralEnd() As System.Web.UI.LiteralControl
        Dim lit As New LiteralControl(Strings.PartRequestsEnd)
        Return lit
    End Function

    ''' <summary>
    ''' Creates a new label on each call, stores it in lblPartRequests and returns that same
    ''' instance. Callers and other members therefore share one label per build.
    ''' </summary>
    Private Function BuildLabelPartRequests() As System.Web.UI.WebControls.Label

        Me.lblPartRequests = New System.Web.UI.WebControls.Label
        With Me.lblPartRequests
            .ApplyStyleSheetSkin(Page)
            .ID = GidLiteralPartRequests
            ' With view state off, text set during a request is not restored on postback. It
            ' reverts to the resource caption unless it is set again.
            .EnableViewState = False
            .Text = GridPartsResource.GridCaptionRequests
            ' The label takes the full width of its container.
            .Width = New Unit(100, UnitType.Percentage)

        End With

        Return Me.lblPartRequests
    End Function

#End Region

End Class
End Namespace
