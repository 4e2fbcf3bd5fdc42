Imports System.ComponentModel
Imports Telerik.Web.UI

Namespace ASP
    Partial Public Class workorderedit_aspx
        Inherits WorkorderEdit

        ''' <summary>
        ''' Runs each time the link data-binds, so its visibility follows the grid's insert state on
        ''' every bind. The link is hidden while a new travel row is open and shown again on the
        ''' first bind after the insert closes.
        ''' </summary>
        Public Sub __DataBinding__control480(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim target As System.Web.UI.WebControls.LinkButton
            ' This handler must only be wired to a LinkButton, because CType throws
            ' InvalidCastException for any other sender.
            target = CType(sender, System.Web.UI.WebControls.LinkButton)
            Dim Container As Telerik.Web.UI.GridItem
            Container = CType(target.BindingContainer, Telerik.Web.UI.GridItem)
            ' IsItemInserted is true while the master table's insert form is open. Setting Visible
            ' to False means the link renders no markup at all, so it is not just hidden by style.
            target.Visible = Not gridTravel.MasterTableView.IsItemInserted
        End Sub

        ''' <summary>
        ''' DebuggerNonUserCode makes the debugger step over this method by default. To stop inside
        ''' it, a breakpoint has to be placed there explicitly.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelLinkSuffix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(44157))
            ' Setting TemplateControl ties the literal to this page, so anything it resolves is
            ' resolved relative to this page.
            literal.TemplateControl = Me
            ' New Object(4) creates five slots, indexed 0 to 4, because Visual Basic takes the
            ' upper bound rather than the length. Only indexes 0, 2, 3 and 4 are filled, and index
            ' 1 stays Nothing.
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 54945
            traceData(3) = 26
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTravelLinkTemplate(ByVal ctrl As System.Web.UI.Control)
            Dim prefix As System.Web.UI.LiteralControl = BuildLinkTemplateStart()
            ' The container is cast to IParserAccessor so that children can be added the same way
            ' parsed markup adds them. The order of the AddParsedSubObject calls is the order in
            ' which they render.
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            ' The prefix, link and suffix are added in that order. Moving a call moves that piece
            ' of output in the rendered cell.
            parser.AddParsedSubObject(prefix)
            Dim link As System.Web.UI.WebControls.LinkButton = BuildSelectLinkButton()
            parser.AddParsedSubObject(link)
            Dim suffix As System.Web.UI.LiteralControl = BuildTravelLinkSuffix()
            parser.AddParsedSubObject(suffix)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub ConfigureEditFormColumn(ByVal column As Telerik.Web.UI.GridEditCommandColumn)
            ' This UniqueName differs from the one given to the grid's command column. Keep the
            ' two different, because the grid identifies columns by this name.
            column.UniqueName = Global.A.M.A(74257)
            column.CancelImageUrl = Global.A.M.A(49319)
            ' The texts are empty so that each button shows only its image, which matches the
            ' ImageButton type set below.
            column.CancelText = ""
            column.EditImageUrl = Global.A.M.A(49366)
            column.EditText = ""
            column.UpdateImageUrl = Global.A.M.A(49409)
            column.UpdateText = ""
            column.InsertText = ""
            ' Insert uses the same image key as Update, so saving a new row and saving an edited
            ' row look identical.
            column.InsertImageUrl = Global.A.M.A(49409)
            ' With ImageButton, the image URLs above are what is rendered. Leaving an image key
            ' without a valid URL would leave that button with nothing visible.
            column.ButtonType = Telerik.Web.UI.GridButtonColumnType.ImageButton
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub ConfigureEditFormSettings(ByVal settings As Telerik.Web.UI.GridEditFormSettings)
            ' The edit form's own edit column is configured with the same images and empty texts
            ' as the grid's command column. A change to one usually needs the same change in the
            ' other.
            ConfigureEditFormColumn(settings.EditColumn)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub ConfigureEditColumnHeaderStyle(ByVal style As System.Web.UI.WebControls.TableItemStyle)
            ' The width is a fixed 16 pixels rather than a percentage, so this column does not
            ' stretch when the grid widens.
            style.Width = New System.Web.UI.WebControls.Unit(16.0R, System.Web.UI.WebControls.UnitType.Pixel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelEditCommandColumn() As Telerik.Web.UI.GridEditCommandColumn
            Dim column As New Telerik.Web.UI.GridEditCommandColumn()
            ' The command column's name differs from the edit-form column's name set in
            ' ConfigureEditFormColumn, which keeps the two distinct in the grid.
            column.UniqueName = Global.A.M.A(8939)
            ' These image and text settings repeat the ones in ConfigureEditFormColumn. Both
            ' places must change together to keep the row buttons and the edit form buttons alike.
            column.CancelImageUrl = Global.A.M.A(49319)
            column.CancelText = ""
            column.EditImageUrl = Global.A.M.A(49366)
            column.EditText = ""
            column.UpdateImageUrl = Global.A.M.A(49409)
            column.UpdateText = ""
            column.InsertText = ""
            column.InsertImageUrl = Global.A.M.A(49409)
            column.ButtonType = Telerik.Web.UI.GridButtonColumnType.ImageButton
            ' Header styling is applied last, after the buttons are set up. It only affects the
            ' header cell and the column's width.
            ConfigureEditColumnHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn1ItemPrefix() As System.Web.UI.LiteralControl
            ' The item prefix uses the same text key as every other cell prefix in this grid.
            ' Changing that string changes the wrapping of all six columns, in both display and
            ' edit mode.
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 56182
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn1ItemLabel() As System.Web.UI.WebControls.Label
            Dim label As New System.Web.UI.WebControls.Label()
            label.TemplateControl = Me
            ' The page's stylesheet skin is applied before any other property is set. Properties
            ' assigned after this line therefore override what the skin supplies.
            label.ApplyStyleSheetSkin(Me)
            ' This ID repeats in every row of the grid. That is allowed because each grid item is
            ' its own naming container, but the ID must not be reused by another control inside
            ' the same template.
            label.ID = Global.A.M.A(83999)
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = label
            traceData(2) = 56220
            traceData(3) = 51
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn1ItemSuffix() As System.Web.UI.LiteralControl
            ' The same suffix key is shared by every cell, in both item and edit templates, so the
            ' suffix has to stay in step with the shared prefix.
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 56271
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTravelColumn1ItemTemplate(ByVal ctrl As System.Web.UI.Control)
            Dim prefix As System.Web.UI.LiteralControl = BuildTravelColumn1ItemPrefix()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(prefix)
            Dim label As System.Web.UI.WebControls.Label = BuildTravelColumn1ItemLabel()
            parser.AddParsedSubObject(label)
            Dim suffix As System.Web.UI.LiteralControl = BuildTravelColumn1ItemSuffix()
            parser.AddParsedSubObject(suffix)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn1EditPrefix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 56372
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn1EditCombo() As Telerik.Web.UI.RadComboBox
            Dim combo As New Telerik.Web.UI.RadComboBox()
            combo.TemplateControl = Me
            combo.ApplyStyleSheetSkin(Me)
            ' The edit combo's ID differs from the item label's ID in the same column. Code that
            ' reads the control has to use the ID that matches the template the row is in: the
            ' label in display mode, the combo in edit or insert mode.
            combo.ID = Global.A.M.A(83945)
            ' Typing in the combo highlights the first item whose text starts with what was typed.
            combo.MarkFirstMatch = True
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = combo
            traceData(2) = 56410
            traceData(3) = 130
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return combo
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn1EditSuffix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 56540
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTravelColumn1EditTemplate(ByVal ctrl As System.Web.UI.Control)
            Dim prefix As System.Web.UI.LiteralControl = BuildTravelColumn1EditPrefix()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(prefix)
            Dim combo As Telerik.Web.UI.RadComboBox = BuildTravelColumn1EditCombo()
            parser.AddParsedSubObject(combo)
            Dim suffix As System.Web.UI.LiteralControl = BuildTravelColumn1EditSuffix()
            parser.AddParsedSubObject(suffix)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn1() As Telerik.Web.UI.GridTemplateColumn
            Dim column As New Telerik.Web.UI.GridTemplateColumn()
            ' Passing Nothing as the extract method means this template supplies no two-way Bind
            ' values to the grid. Values shown here come only from code that fills the label by
            ' its ID.
            column.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildTravelColumn1ItemTemplate), Nothing)
            ' The edit template also has no extract method, so the grid collects no edited values
            ' from it automatically. The combo has to be read by its ID when a row is updated or
            ' inserted.
            column.EditItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildTravelColumn1EditTemplate), Nothing)
            ' UniqueName and HeaderText come from the same key. Changing the header text therefore
            ' also changes the name the grid uses to look up this column, and any lookup by the
            ' old name would find nothing.
            column.UniqueName = Global.A.M.A(91776)
            ' The header text is the same string as the UniqueName above.
            column.HeaderText = Global.A.M.A(91776)
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn2ItemPrefix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 56812
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn2ItemLabel() As System.Web.UI.WebControls.Label
            Dim label As New System.Web.UI.WebControls.Label()
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = Global.A.M.A(84583)
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = label
            traceData(2) = 56850
            traceData(3) = 50
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn2ItemSuffix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 56900
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTravelColumn2ItemTemplate(ByVal ctrl As System.Web.UI.Control)
            Dim prefix As System.Web.UI.LiteralControl = BuildTravelColumn2ItemPrefix()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(prefix)
            Dim label As System.Web.UI.WebControls.Label = BuildTravelColumn2ItemLabel()
            parser.AddParsedSubObject(label)
            Dim suffix As System.Web.UI.LiteralControl = BuildTravelColumn2ItemSuffix()
            parser.AddParsedSubObject(suffix)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn2EditPrefix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 57001
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn2EditCombo() As Telerik.Web.UI.RadComboBox
            Dim combo As New Telerik.Web.UI.RadComboBox()
            combo.TemplateControl = Me
            combo.ApplyStyleSheetSkin(Me)
            combo.ID = Global.A.M.A(84482)
            combo.MarkFirstMatch = True
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = combo
            traceData(2) = 57039
            traceData(3) = 129
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return combo
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn2EditSuffix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 57168
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTravelColumn2EditTemplate(ByVal ctrl As System.Web.UI.Control)
            Dim prefix As System.Web.UI.LiteralControl = BuildTravelColumn2EditPrefix()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(prefix)
            Dim combo As Telerik.Web.UI.RadComboBox = BuildTravelColumn2EditCombo()
            parser.AddParsedSubObject(combo)
            Dim suffix As System.Web.UI.LiteralControl = BuildTravelColumn2EditSuffix()
            parser.AddParsedSubObject(suffix)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn2() As Telerik.Web.UI.GridTemplateColumn
            Dim column As New Telerik.Web.UI.GridTemplateColumn()
            ' Like column 1, both templates of this column are built without an extract method.
            column.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildTravelColumn2ItemTemplate), Nothing)
            column.EditItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildTravelColumn2EditTemplate), Nothing)
            ' The header text and the column name share one key here as well.
            column.UniqueName = Global.A.M.A(92701)
            column.HeaderText = Global.A.M.A(92701)
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn3ItemPrefix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 57438
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn3ItemLabel() As System.Web.UI.WebControls.Label
            Dim label As New System.Web.UI.WebControls.Label()
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = Global.A.M.A(84014)
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = label
            traceData(2) = 57476
            traceData(3) = 51
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn3ItemSuffix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 57527
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTravelColumn3ItemTemplate(ByVal ctrl As System.Web.UI.Control)
            Dim prefix As System.Web.UI.LiteralControl = BuildTravelColumn3ItemPrefix()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(prefix)
            Dim label As System.Web.UI.WebControls.Label = BuildTravelColumn3ItemLabel()
            parser.AddParsedSubObject(label)
            Dim suffix As System.Web.UI.LiteralControl = BuildTravelColumn3ItemSuffix()
            parser.AddParsedSubObject(suffix)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn3EditPrefix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 57628
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn3EditCombo() As Telerik.Web.UI.RadComboBox
            Dim combo As New Telerik.Web.UI.RadComboBox()
            combo.TemplateControl = Me
            combo.ApplyStyleSheetSkin(Me)
            combo.ID = Global.A.M.A(83958)
            combo.MarkFirstMatch = True
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = combo
            traceData(2) = 57666
            traceData(3) = 130
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return combo
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn3EditSuffix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 57796
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTravelColumn3EditTemplate(ByVal ctrl As System.Web.UI.Control)
            Dim prefix As System.Web.UI.LiteralControl = BuildTravelColumn3EditPrefix()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(prefix)
            Dim combo As Telerik.Web.UI.RadComboBox = BuildTravelColumn3EditCombo()
            parser.AddParsedSubObject(combo)
            Dim suffix As System.Web.UI.LiteralControl = BuildTravelColumn3EditSuffix()
            parser.AddParsedSubObject(suffix)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn3() As Telerik.Web.UI.GridTemplateColumn
            Dim column As New Telerik.Web.UI.GridTemplateColumn()
            ' Column 3 follows the same pattern: a label in display mode and a combo in edit mode,
            ' with no extract method.
            column.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildTravelColumn3ItemTemplate), Nothing)
            column.EditItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildTravelColumn3EditTemplate), Nothing)
            ' The header text and the column name share one key, as in the other columns.
            column.UniqueName = Global.A.M.A(93087)
            column.HeaderText = Global.A.M.A(93087)
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn4ItemPrefix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 58072
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn4ItemLabel() As System.Web.UI.WebControls.Label
            Dim label As New System.Web.UI.WebControls.Label()
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = Global.A.M.A(84038)
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = label
            traceData(2) = 58110
            traceData(3) = 52
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn4ItemSuffix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 58162
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTravelColumn4ItemTemplate(ByVal ctrl As System.Web.UI.Control)
            Dim prefix As System.Web.UI.LiteralControl = BuildTravelColumn4ItemPrefix()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(prefix)
            Dim label As System.Web.UI.WebControls.Label = BuildTravelColumn4ItemLabel()
            parser.AddParsedSubObject(label)
            Dim suffix As System.Web.UI.LiteralControl = BuildTravelColumn4ItemSuffix()
            parser.AddParsedSubObject(suffix)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn4EditPrefix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 58263
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn4EditPicker() As Telerik.Web.UI.RadDateTimePicker
            ' The picker's value is not bound by this template. With no extract method, the chosen
            ' date reaches the grid only if code reads the picker by its ID.
            Dim picker As New Telerik.Web.UI.RadDateTimePicker()
            picker.TemplateControl = Me
            picker.ApplyStyleSheetSkin(Me)
            picker.ID = Global.A.M.A(83971)
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = picker
            traceData(2) = 58301
            traceData(3) = 122
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return picker
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn4EditSuffix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 58423
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTravelColumn4EditTemplate(ByVal ctrl As System.Web.UI.Control)
            Dim prefix As System.Web.UI.LiteralControl = BuildTravelColumn4EditPrefix()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(prefix)
            Dim picker As Telerik.Web.UI.RadDateTimePicker = BuildTravelColumn4EditPicker()
            parser.AddParsedSubObject(picker)
            Dim suffix As System.Web.UI.LiteralControl = BuildTravelColumn4EditSuffix()
            parser.AddParsedSubObject(suffix)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn4() As Telerik.Web.UI.GridTemplateColumn
            Dim column As New Telerik.Web.UI.GridTemplateColumn()
            ' Column 4 shows a label in display mode and a date-time picker in edit mode. The
            ' label only shows whatever text code assigns to it by ID.
            column.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildTravelColumn4ItemTemplate), Nothing)
            column.EditItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildTravelColumn4EditTemplate), Nothing)
            ' HeaderText is assigned before UniqueName here. The order does not matter, because
            ' both take the same key.
            column.HeaderText = Global.A.M.A(93112)
            column.UniqueName = Global.A.M.A(93112)
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn5ItemPrefix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 58697
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn5ItemLabel() As System.Web.UI.WebControls.Label
            Dim label As New System.Web.UI.WebControls.Label()
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = Global.A.M.A(84055)
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = label
            traceData(2) = 58735
            traceData(3) = 51
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn5ItemSuffix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 58786
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTravelColumn5ItemTemplate(ByVal ctrl As System.Web.UI.Control)
            Dim prefix As System.Web.UI.LiteralControl = BuildTravelColumn5ItemPrefix()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(prefix)
            Dim label As System.Web.UI.WebControls.Label = BuildTravelColumn5ItemLabel()
            parser.AddParsedSubObject(label)
            Dim suffix As System.Web.UI.LiteralControl = BuildTravelColumn5ItemSuffix()
            parser.AddParsedSubObject(suffix)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn5EditPrefix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 58887
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn5EditPicker() As Telerik.Web.UI.RadDateTimePicker
            ' The second picker is built exactly like the first, except that its ID is different.
            ' Code that reads either picker must use the correct ID.
            Dim picker As New Telerik.Web.UI.RadDateTimePicker()
            picker.TemplateControl = Me
            picker.ApplyStyleSheetSkin(Me)
            picker.ID = Global.A.M.A(83986)
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = picker
            traceData(2) = 58925
            traceData(3) = 121
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return picker
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn5EditSuffix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 59046
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTravelColumn5EditTemplate(ByVal ctrl As System.Web.UI.Control)
            Dim prefix As System.Web.UI.LiteralControl = BuildTravelColumn5EditPrefix()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(prefix)
            Dim picker As Telerik.Web.UI.RadDateTimePicker = BuildTravelColumn5EditPicker()
            parser.AddParsedSubObject(picker)
            Dim suffix As System.Web.UI.LiteralControl = BuildTravelColumn5EditSuffix()
            parser.AddParsedSubObject(suffix)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn5() As Telerik.Web.UI.GridTemplateColumn
            Dim column As New Telerik.Web.UI.GridTemplateColumn()
            column.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildTravelColumn5ItemTemplate), Nothing)
            column.EditItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildTravelColumn5EditTemplate), Nothing)
            ' Header and name share one key, as in column 4.
            column.HeaderText = Global.A.M.A(93143)
            column.UniqueName = Global.A.M.A(93143)
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn6ItemPrefix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 59318
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn6ItemLabel() As System.Web.UI.WebControls.Label
            Dim label As New System.Web.UI.WebControls.Label()
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = Global.A.M.A(83742)
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = label
            traceData(2) = 59356
            traceData(3) = 54
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn6ItemSuffix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 59410
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTravelColumn6ItemTemplate(ByVal ctrl As System.Web.UI.Control)
            Dim prefix As System.Web.UI.LiteralControl = BuildTravelColumn6ItemPrefix()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(prefix)
            Dim label As System.Web.UI.WebControls.Label = BuildTravelColumn6ItemLabel()
            parser.AddParsedSubObject(label)
            Dim suffix As System.Web.UI.LiteralControl = BuildTravelColumn6ItemSuffix()
            parser.AddParsedSubObject(suffix)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn6EditPrefix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55083))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 59511
            traceData(3) = 38
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn6EditTextBox() As System.Web.UI.WebControls.TextBox
            ' The notes box is the only plain text control in the edit templates. It is created
            ' without a skin-independent style, so its look comes from the skin and the properties
            ' set below.
            Dim textBox As New System.Web.UI.WebControls.TextBox()
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = Global.A.M.A(83554)
            ' With view state off, the text is not carried between postbacks in view state. The
            ' posted form value still sets Text on postback, so edits are not lost, but any text
            ' set in code before rendering must be set again on each request that renders it.
            textBox.EnableViewState = False
            ' Rows sets the visible height to 10 lines. It only applies because TextMode is
            ' MultiLine below.
            textBox.Rows = 10
            ' MultiLine renders a text area instead of a single-line input.
            textBox.TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine
            ' At 100 percent, the box fills the width of its cell whatever width the column is
            ' given.
            textBox.Width = New System.Web.UI.WebControls.Unit(100.0R, System.Web.UI.WebControls.UnitType.Percentage)
            ' The length limit is 255 characters. Any length check done elsewhere should use the
            ' same number.
            textBox.MaxLength = 255
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = textBox
            traceData(2) = 59549
            traceData(3) = 182
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return textBox
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTravelColumn6EditSuffix() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(Global.A.M.A(55921))
            literal.TemplateControl = Me
            Dim traceData As Object() = New Object(4) {}
            traceData(0) = literal
            traceData(2) = 59731
            traceData(3) = 34
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTravelColumn6EditTemplate(ByVal ctrl As System.Web.UI.Control)
            Dim prefix As System.Web.UI.LiteralControl = BuildTravelColumn6EditPrefix()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(prefix)
            ' The text box sits between the shared prefix and suffix, like every other edit
            ' control in this grid.
            Dim textBox As System.Web.UI.WebControls.TextBox = BuildTravelColumn6EditTextBox()
            parser.AddParsedSubObject(textBox)
            Dim suffix As System.Web.UI.LiteralControl = BuildTravelColumn6EditSuffix()
            parser.AddParsedSubObject(suffix)
        End Sub

    End Class
End Namespace
