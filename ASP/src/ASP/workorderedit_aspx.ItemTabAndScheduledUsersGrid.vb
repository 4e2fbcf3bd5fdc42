Imports GARRATO.GarroNex.BLL
Imports Telerik.Web.UI
Imports Telerik.Web.UI.Upload
Namespace ASP
Partial Public Class workorderedit_aspx
    Inherits WorkorderEdit



#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' This builds the first tab's page view. It holds the service-type combo, the status combo, a
    ''' hyperlink and the comment text box, separated by literal markup.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControlpv1() As Telerik.Web.UI.RadPageView
        Dim __ctrl As Telerik.Web.UI.RadPageView

        __ctrl = New Telerik.Web.UI.RadPageView
        ' The field is assigned before children are added. Code reaching Me.pv1 during the build
        ' sees the same instance that is being filled.
        Me.pv1 = __ctrl
        ' The page's stylesheet theme is applied first so that any property set after it overrides
        ' the skin. Moving this call below the assignments would let the skin win instead.
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "pv1"
        Dim literal0 As System.Web.UI.LiteralControl
        literal0 = BuildUnitLiteral3()
        ' Children are added in markup order, literal text interleaved with controls. That order
        ' is the render order, so moving a call here moves that element on the page.
        Dim __parser As System.Web.UI.IParserAccessor
        __parser = __ctrl
        __parser.AddParsedSubObject(literal0)
        Dim label1 As System.Web.UI.WebControls.Label
        label1 = BuildUnitServiceTypeLabel()
        __parser.AddParsedSubObject(label1)
        Dim literal1 As System.Web.UI.LiteralControl
        literal1 = BuildUnitLiteral4()
        __parser.AddParsedSubObject(literal1)
        Dim ddlWorkorderService As Telerik.Web.UI.RadComboBox
        ddlWorkorderService = BuildCbWorkorderItemUnitServiceTypeID()
        __parser.AddParsedSubObject(ddlWorkorderService)
        Dim literal2 As System.Web.UI.LiteralControl
        literal2 = BuildUnitLiteral5()
        __parser.AddParsedSubObject(literal2)
        Dim lbl As System.Web.UI.WebControls.Label
        lbl = BuildBtnUnitID()
        __parser.AddParsedSubObject(lbl)
        Dim literal3 As System.Web.UI.LiteralControl
        literal3 = BuildUnitLiteral6()
        __parser.AddParsedSubObject(literal3)
        Dim ddlStatus As Telerik.Web.UI.RadComboBox
        ddlStatus = BuildCbWorkorderItemUnitID()
        __parser.AddParsedSubObject(ddlStatus)
        Dim literal4 As System.Web.UI.LiteralControl
        literal4 = BuildUnitLiteral7()
        __parser.AddParsedSubObject(literal4)
        Dim Label7 As System.Web.UI.WebControls.HyperLink
        Label7 = BuildHlMetered()
        __parser.AddParsedSubObject(Label7)
        Dim literal5 As System.Web.UI.LiteralControl
        literal5 = BuildUnitLiteral8()
        __parser.AddParsedSubObject(literal5)
        Dim txtcomment As System.Web.UI.WebControls.TextBox
        txtcomment = BuildEdWarrantyInfo()
        __parser.AddParsedSubObject(txtcomment)
        Dim literal6 As System.Web.UI.LiteralControl
        literal6 = BuildUnitLiteral9()
        __parser.AddParsedSubObject(literal6)
        ' Trace data is recorded for the finished page view only after all of its children are
        ' attached.
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 26036, 1725, False})
        Return __ctrl

    End Function

#End Region

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 27761, 14, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote0() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 27798, 14, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote1() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 27857, 18, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Sub __ConfigControltagGridClientSettingsResizing(ByVal __ctrl As Telerik.Web.UI.GridResizing)
        ' Column widths are fixed. This keeps the 16-pixel icon columns from being dragged wider
        ' on the client.
        __ctrl.AllowColumnResize = False
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __ConfigControltagGridClientSettingsSelecting(ByVal __ctrl As Telerik.Web.UI.GridSelecting)
        ' Rows can be selected with a click on the client. Selection alone posts nothing back.
        __ctrl.AllowRowSelect = True
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __ConfigControltagGridClientSettings(ByVal __ctrl As Telerik.Web.UI.GridClientSettings)
        ' Resizing and selecting are configured as separate sub-objects of the same client
        ' settings.
        Me.__ConfigControltagGridClientSettingsResizing(__ctrl.Resizing)
        Me.__ConfigControltagGridClientSettingsSelecting(__ctrl.Selecting)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote2() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        ' Setting TemplateControl ties this template-built control to this page. Relative paths
        ' and resources inside the template then resolve against the page.
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 28643, 30, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote3() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 28809, 77, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControllbAddUnknown() As System.Web.UI.WebControls.LinkButton
        Dim LinkButton As System.Web.UI.WebControls.LinkButton

        LinkButton = New System.Web.UI.WebControls.LinkButton
        LinkButton.TemplateControl = Me
        ' Skin first, then ID and CommandName, so explicit settings take precedence over the
        ' theme.
        LinkButton.ApplyStyleSheetSkin(Me)
        LinkButton.ID = "lbAddUnknown"
        ' "Add_Unknown" is not one of the grid's built-in command names, such as InitInsert. It
        ' bubbles up as an ItemCommand, and the grid takes no action on it by itself, so whatever
        ' it does must be handled from that event.
        LinkButton.CommandName = "Add_Unknown"
        Dim Blockquote3 As System.Web.UI.LiteralControl
        Blockquote3 = __BuildControltagBlockquote3()
        Dim __parser As System.Web.UI.IParserAccessor
        __parser = LinkButton
        __parser.AddParsedSubObject(Blockquote3)
        ' This handler runs on the command item's DataBinding. Visibility therefore follows the
        ' grid's state at every rebind, not only at first load. Setting Visible anywhere earlier
        ' would be overwritten here.
        AddHandler LinkButton.DataBinding, AddressOf Me.__DataBinding__control218
        Me.__PageInspector_SetTraceData(New Object() {LinkButton, Nothing, 28673, 230, False})
        Return LinkButton

    End Function

    ''' <summary>
    ''' This is public so it can be wired by AddHandler from the link's build method. The sender is
    ''' always the lbAddUnknown link.
    ''' </summary>
    Public Sub __DataBinding__control218(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim LinkButton As System.Web.UI.WebControls.LinkButton
        Dim Container As Telerik.Web.UI.GridItem

        LinkButton = CType(sender, System.Web.UI.WebControls.LinkButton)
        Container = CType(LinkButton.BindingContainer, Telerik.Web.UI.GridItem)

        ' The link is hidden whenever the table view has an insert form open. Users therefore
        ' cannot start a second add until that insert is saved or cancelled. This is re-evaluated
        ' each time the command item data-binds, so a rebind after insert or cancel brings the
        ' link back.
        LinkButton.Visible = Not gridScheduledUsers.MasterTableView.IsItemInserted

    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote4() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 28903, 26, True})
        Return Blockquote

    End Function

    ''' <summary>
    ''' The command item template is a blockquote-wrapped add link. Its children are added in the
    ''' order they render.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTemplate0(ByVal __ctrl As System.Web.UI.Control)
        Dim Blockquote2 As System.Web.UI.LiteralControl
        Dim LinkButtonAddUnknown As System.Web.UI.WebControls.LinkButton
        Dim Blockquote4 As System.Web.UI.LiteralControl
        Dim __parser As System.Web.UI.IParserAccessor

        Blockquote2 = __BuildControltagBlockquote2()
        __parser = __ctrl
        __parser.AddParsedSubObject(Blockquote2)
        LinkButtonAddUnknown = __BuildControllbAddUnknown()
        __parser.AddParsedSubObject(LinkButtonAddUnknown)
        Blockquote4 = __BuildControltagBlockquote4()
        __parser.AddParsedSubObject(Blockquote4)

    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlEditFormSettings0(ByVal __ctrl As Telerik.Web.UI.GridEditCommandColumn)
        __ctrl.UniqueName = "EditCommandColumn"
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __ConfigControltagGridEditFormSettings(ByVal __ctrl As Telerik.Web.UI.GridEditFormSettings)
        ' This sets the UniqueName of the edit form's own command column, as opposed to the grid's
        ' edit column.
        Me.__BuildControlEditFormSettings0(__ctrl.EditColumn)
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __ConfigControltagTableCellStyle0(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
        __ctrl.Width = New System.Web.UI.WebControls.Unit(16.0R, System.Web.UI.WebControls.UnitType.Pixel)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControlEditCommandColumn0() As Telerik.Web.UI.GridEditCommandColumn
        Dim EditCommandColumn As Telerik.Web.UI.GridEditCommandColumn

        ' The cancel image points to rebindGrid.gif. Cancelling closes the form through the grid's
        ' own Cancel command.
        EditCommandColumn = New Telerik.Web.UI.GridEditCommandColumn
        EditCommandColumn.UniqueName = "EditCommandColumn"
        EditCommandColumn.CancelImageUrl = "~/images/rebindGrid.gif"
        ' Every text is empty, so the buttons show only their images. Insert and Update share the
        ' same save image, and Cancel reuses the rebind image.
        EditCommandColumn.CancelText = ""
        EditCommandColumn.EditImageUrl = "~/images/edt.gif"
        EditCommandColumn.EditText = ""
        EditCommandColumn.UpdateImageUrl = "~/images/save.gif"
        EditCommandColumn.UpdateText = ""
        EditCommandColumn.InsertText = ""
        EditCommandColumn.InsertImageUrl = "~/images/save.gif"
        ' ImageButton is what makes the *ImageUrl settings above take effect. With the link type,
        ' the empty Text values would leave the buttons with no visible content.
        EditCommandColumn.ButtonType = Telerik.Web.UI.GridButtonColumnType.ImageButton
        ' The 16-pixel header width matches a single icon column. The delete column uses the same
        ' width.
        Me.__ConfigControltagTableCellStyle0(EditCommandColumn.HeaderStyle)
        Return EditCommandColumn

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote5() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 29843, 38, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControllblScheduledUser() As System.Web.UI.WebControls.Label
        Dim Label As System.Web.UI.WebControls.Label

        ' The label has no bound text of its own; whatever it shows is set on the control after
        ' the row is created.
        Label = New System.Web.UI.WebControls.Label
        Label.TemplateControl = Me
        Label.ApplyStyleSheetSkin(Me)
        Label.ID = "lblScheduledUser"
        Me.__PageInspector_SetTraceData(New Object() {Label, Nothing, 29881, 51, False})
        Return Label

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote6() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 29932, 34, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTemplate1(ByVal __ctrl As System.Web.UI.Control)
        Dim Blockquote5 As System.Web.UI.LiteralControl
        Dim lblScheduledUser As System.Web.UI.WebControls.Label
        Dim Blockquote6 As System.Web.UI.LiteralControl
        Dim __parser As System.Web.UI.IParserAccessor

        Blockquote5 = __BuildControltagBlockquote5()
        __parser = __ctrl
        __parser.AddParsedSubObject(Blockquote5)
        lblScheduledUser = __BuildControllblScheduledUser()
        __parser.AddParsedSubObject(lblScheduledUser)
        Blockquote6 = __BuildControltagBlockquote6()
        __parser.AddParsedSubObject(Blockquote6)

    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote7() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 30033, 38, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlddlScheduleUsers() As Telerik.Web.UI.RadComboBox
        Dim RadComboBox As Telerik.Web.UI.RadComboBox

        RadComboBox = New Telerik.Web.UI.RadComboBox
        RadComboBox.TemplateControl = Me
        RadComboBox.ApplyStyleSheetSkin(Me)
        RadComboBox.ID = "ddlScheduleUsers"
        ' MarkFirstMatch makes typed text select the first item that matches, so a user can pick a
        ' person by typing the start of the name.
        RadComboBox.MarkFirstMatch = True
        Me.__PageInspector_SetTraceData(New Object() {RadComboBox, Nothing, 30071, 130, False})
        Return RadComboBox

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote8() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 30201, 34, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTemplate2(ByVal __ctrl As System.Web.UI.Control)
        Dim Blockquote7 As System.Web.UI.LiteralControl
        Dim ddlScheduleUsers As Telerik.Web.UI.RadComboBox
        Dim Blockquote8 As System.Web.UI.LiteralControl
        Dim __parser As System.Web.UI.IParserAccessor

        Blockquote7 = __BuildControltagBlockquote7()
        __parser = __ctrl
        __parser.AddParsedSubObject(Blockquote7)
        ddlScheduleUsers = __BuildControlddlScheduleUsers()
        __parser.AddParsedSubObject(ddlScheduleUsers)
        Blockquote8 = __BuildControltagBlockquote8()
        __parser.AddParsedSubObject(Blockquote8)

    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControlTemplateColumn0() As Telerik.Web.UI.GridTemplateColumn
        Dim TemplateColumn As Telerik.Web.UI.GridTemplateColumn

        TemplateColumn = New Telerik.Web.UI.GridTemplateColumn
        ' The second argument is Nothing, so this template has no value-extraction method. The
        ' grid's automatic value extraction returns nothing for this column, and edited values
        ' must be read from the template's controls by ID. The same applies to the other three
        ' template columns.
        TemplateColumn.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlTemplate1), Nothing)
        ' In view mode the row shows a label; in the edit form the same column shows the
        ' ddlScheduleUsers combo box. Both live under the one UniqueName "ScheduledUser".
        TemplateColumn.EditItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlTemplate2), Nothing)
        TemplateColumn.UniqueName = "ScheduledUser"
        TemplateColumn.HeaderText = "ScheduledUser"
        Return TemplateColumn

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote9() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 30473, 38, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControllblTechName() As System.Web.UI.WebControls.Label
        Dim Label As System.Web.UI.WebControls.Label

        Label = New System.Web.UI.WebControls.Label
        Label.TemplateControl = Me
        Label.ApplyStyleSheetSkin(Me)
        Label.ID = "lblTechName"
        Me.__PageInspector_SetTraceData(New Object() {Label, Nothing, 30511, 51, False})
        Return Label

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote10() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 30562, 34, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTemplate3(ByVal __ctrl As System.Web.UI.Control)
        Dim Blockquote9 As System.Web.UI.LiteralControl
        Dim lblTechName As System.Web.UI.WebControls.Label
        Dim Blockquote10 As System.Web.UI.LiteralControl
        Dim __parser As System.Web.UI.IParserAccessor

        Blockquote9 = __BuildControltagBlockquote9()
        __parser = __ctrl
        __parser.AddParsedSubObject(Blockquote9)
        lblTechName = __BuildControllblTechName()
        __parser.AddParsedSubObject(lblTechName)
        Blockquote10 = __BuildControltagBlockquote10()
        __parser.AddParsedSubObject(Blockquote10)

    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote11() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 30663, 38, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlddlTechName() As Telerik.Web.UI.RadComboBox
        Dim RadComboBox As Telerik.Web.UI.RadComboBox

        RadComboBox = New Telerik.Web.UI.RadComboBox
        RadComboBox.TemplateControl = Me
        RadComboBox.ApplyStyleSheetSkin(Me)
        RadComboBox.ID = "ddlTechName"
        ' This behaves the same as ddlScheduleUsers: typing highlights the first matching entry.
        RadComboBox.MarkFirstMatch = True
        Me.__PageInspector_SetTraceData(New Object() {RadComboBox, Nothing, 30701, 130, False})
        Return RadComboBox

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote12() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 30831, 34, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTemplate4(ByVal __ctrl As System.Web.UI.Control)
        Dim Blockquote11 As System.Web.UI.LiteralControl
        Dim ddlTechName As Telerik.Web.UI.RadComboBox
        Dim Blockquote12 As System.Web.UI.LiteralControl
        Dim __parser As System.Web.UI.IParserAccessor

        Blockquote11 = __BuildControltagBlockquote11()
        __parser = __ctrl
        __parser.AddParsedSubObject(Blockquote11)
        ddlTechName = __BuildControlddlTechName()
        __parser.AddParsedSubObject(ddlTechName)
        Blockquote12 = __BuildControltagBlockquote12()
        __parser.AddParsedSubObject(Blockquote12)

    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControlTemplateColumn1() As Telerik.Web.UI.GridTemplateColumn
        Dim TemplateColumn As Telerik.Web.UI.GridTemplateColumn

        TemplateColumn = New Telerik.Web.UI.GridTemplateColumn
        TemplateColumn.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlTemplate3), Nothing)
        ' This pairs lblTechName for display with the ddlTechName combo for editing. Code that
        ' fills or reads them needs to know which mode the item is in.
        TemplateColumn.EditItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlTemplate4), Nothing)
        TemplateColumn.UniqueName = "TechName"
        TemplateColumn.HeaderText = "TechName"
        Return TemplateColumn

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote13() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 31095, 38, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControllblWorkStart() As System.Web.UI.WebControls.Label
        Dim Label As System.Web.UI.WebControls.Label

        Label = New System.Web.UI.WebControls.Label
        Label.TemplateControl = Me
        Label.ApplyStyleSheetSkin(Me)
        Label.ID = "lblWorkStart"
        Me.__PageInspector_SetTraceData(New Object() {Label, Nothing, 31133, 52, False})
        Return Label

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote14() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 31185, 34, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTemplate5(ByVal __ctrl As System.Web.UI.Control)
        Dim Blockquote13 As System.Web.UI.LiteralControl
        Dim lblWorkStart As System.Web.UI.WebControls.Label
        Dim Blockquote14 As System.Web.UI.LiteralControl
        Dim __parser As System.Web.UI.IParserAccessor

        Blockquote13 = __BuildControltagBlockquote13()
        __parser = __ctrl
        __parser.AddParsedSubObject(Blockquote13)
        lblWorkStart = __BuildControllblWorkStart()
        __parser.AddParsedSubObject(lblWorkStart)
        Blockquote14 = __BuildControltagBlockquote14()
        __parser.AddParsedSubObject(Blockquote14)

    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote15() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 31286, 38, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControldpWorkStart() As Telerik.Web.UI.RadDateTimePicker
        Dim RadDateTimePicker As Telerik.Web.UI.RadDateTimePicker

        ' Each edit form gets its own picker. Nothing set here limits the date range or requires a
        ' value, so an empty start time is possible.
        RadDateTimePicker = New Telerik.Web.UI.RadDateTimePicker
        RadDateTimePicker.TemplateControl = Me
        RadDateTimePicker.ApplyStyleSheetSkin(Me)
        RadDateTimePicker.ID = "dpWorkStart"
        Me.__PageInspector_SetTraceData(New Object() {RadDateTimePicker, Nothing, 31324, 123, False})
        Return RadDateTimePicker

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote16() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 31447, 34, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTemplate6(ByVal __ctrl As System.Web.UI.Control)
        Dim Blockquote15 As System.Web.UI.LiteralControl
        Dim dpWorkStart As Telerik.Web.UI.RadDateTimePicker
        Dim Blockquote16 As System.Web.UI.LiteralControl
        Dim __parser As System.Web.UI.IParserAccessor

        Blockquote15 = __BuildControltagBlockquote15()
        __parser = __ctrl
        __parser.AddParsedSubObject(Blockquote15)
        dpWorkStart = __BuildControldpWorkStart()
        __parser.AddParsedSubObject(dpWorkStart)
        Blockquote16 = __BuildControltagBlockquote16()
        __parser.AddParsedSubObject(Blockquote16)

    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControlTemplateColumn2() As Telerik.Web.UI.GridTemplateColumn
        Dim TemplateColumn As Telerik.Web.UI.GridTemplateColumn

        TemplateColumn = New Telerik.Web.UI.GridTemplateColumn
        TemplateColumn.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlTemplate5), Nothing)
        ' The label is used in view mode and the date-time picker in edit mode. Both controls
        ' carry an ID that repeats in every row, and the grid's naming containers keep them apart.
        TemplateColumn.EditItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlTemplate6), Nothing)
        TemplateColumn.HeaderText = "WorkStart"
        TemplateColumn.UniqueName = "WorkStart"
        Return TemplateColumn

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote17() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 31709, 38, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControllblTimeTemp() As System.Web.UI.WebControls.Label
        Dim Label As System.Web.UI.WebControls.Label

        Label = New System.Web.UI.WebControls.Label
        Label.TemplateControl = Me
        Label.ApplyStyleSheetSkin(Me)
        Label.ID = "lblTimeTemp"
        Me.__PageInspector_SetTraceData(New Object() {Label, Nothing, 31747, 51, False})
        Return Label

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote18() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 31798, 34, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTemplate7(ByVal __ctrl As System.Web.UI.Control)
        Dim Blockquote17 As System.Web.UI.LiteralControl
        Dim lblTimeTemp As System.Web.UI.WebControls.Label
        Dim Blockquote18 As System.Web.UI.LiteralControl
        Dim __parser As System.Web.UI.IParserAccessor

        Blockquote17 = __BuildControltagBlockquote17()
        __parser = __ctrl
        __parser.AddParsedSubObject(Blockquote17)
        lblTimeTemp = __BuildControllblTimeTemp()
        __parser.AddParsedSubObject(lblTimeTemp)
        Blockquote18 = __BuildControltagBlockquote18()
        __parser.AddParsedSubObject(Blockquote18)

    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote19() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 31899, 38, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControldpWorkStop() As Telerik.Web.UI.RadDateTimePicker
        Dim RadDateTimePicker As Telerik.Web.UI.RadDateTimePicker

        ' The stop picker is set up the same as the start picker, with no minimum tied to the
        ' start time.
        RadDateTimePicker = New Telerik.Web.UI.RadDateTimePicker
        RadDateTimePicker.TemplateControl = Me
        RadDateTimePicker.ApplyStyleSheetSkin(Me)
        RadDateTimePicker.ID = "dpWorkStop"
        Me.__PageInspector_SetTraceData(New Object() {RadDateTimePicker, Nothing, 31937, 122, False})
        Return RadDateTimePicker

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBlockquote20() As System.Web.UI.LiteralControl
        Dim Blockquote As System.Web.UI.LiteralControl

        Blockquote = New System.Web.UI.LiteralControl("<blockquote>")
        Blockquote.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {Blockquote, Nothing, 32059, 34, True})
        Return Blockquote

    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTemplate8(ByVal __ctrl As System.Web.UI.Control)
        Dim Blockquote19 As System.Web.UI.LiteralControl
        Dim dpWorkStop As Telerik.Web.UI.RadDateTimePicker
        Dim Blockquote20 As System.Web.UI.LiteralControl
        Dim __parser As System.Web.UI.IParserAccessor

        Blockquote19 = __BuildControltagBlockquote19()
        __parser = __ctrl
        __parser.AddParsedSubObject(Blockquote19)
        dpWorkStop = __BuildControldpWorkStop()
        __parser.AddParsedSubObject(dpWorkStop)
        Blockquote20 = __BuildControltagBlockquote20()
        __parser.AddParsedSubObject(Blockquote20)

    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControlTemplateColumn3() As Telerik.Web.UI.GridTemplateColumn
        Dim TemplateColumn As Telerik.Web.UI.GridTemplateColumn

        TemplateColumn = New Telerik.Web.UI.GridTemplateColumn
        TemplateColumn.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlTemplate7), Nothing)
        ' The pattern matches WorkStart: lblTimeTemp shows the value, and dpWorkStop edits it. No
        ' start-before-stop check is made in these controls.
        TemplateColumn.EditItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlTemplate8), Nothing)
        TemplateColumn.HeaderText = "WorkStop"
        TemplateColumn.UniqueName = "WorkStop"
        Return TemplateColumn

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBoundColumn() As Telerik.Web.UI.GridBoundColumn
        Dim BoundColumn As Telerik.Web.UI.GridBoundColumn

        BoundColumn = New Telerik.Web.UI.GridBoundColumn
        ' As a bound column, Comment is displayed from the data item. In the edit form it gets a
        ' default text editor whose value the grid can extract, unlike the template columns.
        BoundColumn.DataField = "Comment"
        BoundColumn.HeaderText = "Comment"
        BoundColumn.UniqueName = "Comment"
        Return BoundColumn

    End Function

    <DebuggerNonUserCode()> _
    Private Sub __ConfigControltagTableCellStyle1(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
        __ctrl.Width = New System.Web.UI.WebControls.Unit(16.0R, System.Web.UI.WebControls.UnitType.Pixel)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagButtonColumn() As Telerik.Web.UI.GridButtonColumn
        Dim ButtonColumn As Telerik.Web.UI.GridButtonColumn

        ButtonColumn = New Telerik.Web.UI.GridButtonColumn
        ' "Delete" is a built-in grid command name. The grid raises its DeleteCommand for it, with
        ' no confirmation step set on this column.
        ButtonColumn.CommandName = "Delete"
        ' The column is icon-only because ButtonType is set to ImageButton below; no Text is
        ' given.
        ButtonColumn.ImageUrl = "~/images/trash.gif"
        ButtonColumn.UniqueName = "DeleteColumn"
        ButtonColumn.ButtonType = Telerik.Web.UI.GridButtonColumnType.ImageButton
        Me.__ConfigControltagTableCellStyle1(ButtonColumn.HeaderStyle)
        Return ButtonColumn

    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltagBoundColumn0() As Telerik.Web.UI.GridBoundColumn
        Dim BoundColumn As Telerik.Web.UI.GridBoundColumn

        ' The bound field name must match a property of the data items exactly, or binding fails
        ' for every row.
        BoundColumn = New Telerik.Web.UI.GridBoundColumn
        BoundColumn.DataField = "StaffID"
        ' The cell value is treated as a Guid. Code reading the key can rely on that type rather
        ' than parsing text.
        BoundColumn.DataType = GetType(System.Guid)
        ' Display = False hides the column with styling while its cell is still rendered. StaffID
        ' therefore stays readable from each row, which is why this column exists at all. Making
        ' it Visible = False instead would change what reaches the page.
        BoundColumn.Display = False
        BoundColumn.UniqueName = "StaffID"
        Return BoundColumn

    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlColumns0(ByVal __ctrl As Telerik.Web.UI.GridColumnCollection)
        Dim EditCommandColumn As Telerik.Web.UI.GridEditCommandColumn
        Dim GridTemplateColumn0 As Telerik.Web.UI.GridTemplateColumn
        Dim GridTemplateColumn1 As Telerik.Web.UI.GridTemplateColumn
        Dim GridTemplateColumn2 As Telerik.Web.UI.GridTemplateColumn
        Dim GridTemplateColumn3 As Telerik.Web.UI.GridTemplateColumn
        Dim BoundColumn As Telerik.Web.UI.GridBoundColumn
        Dim ButtonColumn As Telerik.Web.UI.GridButtonColumn
        Dim BoundColumn0 As Telerik.Web.UI.GridBoundColumn

        EditCommandColumn = __BuildControlEditCommandColumn0()
        __ctrl.Add(EditCommandColumn)
        ' ScheduledUser comes first, then TechName, WorkStart and WorkStop; their headers are the
        ' raw unique names.
        GridTemplateColumn0 = __BuildControlTemplateColumn0()
        __ctrl.Add(GridTemplateColumn0)
        GridTemplateColumn1 = __BuildControlTemplateColumn1()
        __ctrl.Add(GridTemplateColumn1)
        GridTemplateColumn2 = __BuildControlTemplateColumn2()
        __ctrl.Add(GridTemplateColumn2)
        GridTemplateColumn3 = __BuildControlTemplateColumn3()
        __ctrl.Add(GridTemplateColumn3)
        BoundColumn = __BuildControltagBoundColumn()
        __ctrl.Add(BoundColumn)
        ' The delete button sits after Comment. The hidden StaffID is kept last so it never shifts
        ' the visible layout.
        ButtonColumn = __BuildControltagButtonColumn()
        __ctrl.Add(ButtonColumn)
        BoundColumn0 = __BuildControltagBoundColumn0()
        __ctrl.Add(BoundColumn0)

    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __ConfigControltag(ByVal __ctrl As Telerik.Web.UI.GridTableView)
        ' The command item uses a non-bindable template; it only holds the Add_Unknown link. Its
        ' DataBinding handler still runs, because the grid data-binds the command item with the
        ' rest of the table.
        __ctrl.CommandItemTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlTemplate0))
        ' With this off, the grid pulls only fields named by a column's DataField from each data
        ' item. Here those are "Comment" and "StaffID". Template columns bind nothing by field, so
        ' any other value must come from these two columns or from the data item itself.
        __ctrl.RetrieveAllDataFields = False
        ' EditForms shows the columns' EditItemTemplates in a form placed under the row, not in
        ' the row's own cells. The combo boxes and date pickers below appear in that form. The
        ' Comment column gets the grid's default editor for a bound column.
        __ctrl.EditMode = Telerik.Web.UI.GridEditMode.EditForms
        ' The command item, and with it the add link, is shown only below the rows, never above.
        __ctrl.CommandItemDisplay = Telerik.Web.UI.GridCommandItemDisplay.Bottom
        ' The edit form has its own Update/Cancel column, separate from the grid's
        ' EditCommandColumn. This gives it a fixed UniqueName so it can be found in the form by
        ' name.
        Me.__ConfigControltagGridEditFormSettings(__ctrl.EditFormSettings)
        ' Columns are added in display order, left to right. The edit button comes first, the
        ' hidden StaffID last. Each UniqueName is how a column's cell is addressed in an item, so
        ' the names must stay unique within this table view.
        Me.__BuildControlColumns0(__ctrl.Columns)
    End Sub

End Class
End Namespace
