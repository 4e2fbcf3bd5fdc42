Namespace ASP
Partial Public Class workorderedit_aspx
    Inherits WorkorderEdit
    Implements Global.System.Web.IHttpHandler

    ''' <summary>
    ''' DebuggerNonUserCode marks each builder as non-user code, so a debugger using Just My Code
    ''' steps over it. This builder creates the approval-date picker, stores it in dtDateApproved so
    ''' other page code can read the chosen date, and returns it. It does not attach the picker to
    ''' any parent: pnlQuote adds the returned picker as its eleventh child, just after the output
    ''' of the lblDateApproved builder and the literal that follows it.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControldtDateApproved() As Global.Telerik.Web.UI.RadDateTimePicker
        Dim ctrl As Global.Telerik.Web.UI.RadDateTimePicker
        ctrl = New Global.Telerik.Web.UI.RadDateTimePicker
        ' The field is assigned before any property is set, so the field and the returned object
        ' are always the same instance. Code that reads dtDateApproved works with this picker once
        ' the builder has run.
        Me.dtDateApproved = ctrl
        ' The skin is applied before the ID and the explicit property values, so the settings made
        ' below win over any matching values the skin supplies.
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "dtDateApproved"
        ' SharedCalendarID is declared on RadDatePicker, which RadDateTimePicker derives from, and
        ' the cast only reaches that member. With a shared calendar the picker opens the page
        ' control whose ID is "calOutPopup" and has no calendar of its own, so this string must
        ' keep matching that control's ID.
        CType(ctrl, Global.Telerik.Web.UI.RadDatePicker).SharedCalendarID = "calOutPopup"
        ' All six pickers built in this file point at "timeView" for their time list and at
        ' "calOutPopup" for their calendar. Renaming either shared control therefore affects every
        ' one of them at once.
        ctrl.SharedTimeViewID = "timeView"
        ' The traced array holds the control, Nothing, two integers and a flag. In this file the
        ' flag is True for every literal builder and False for every other builder, and the
        ' integers differ from builder to builder.
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 12019, 175, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral12194() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ' Literal text is emitted as is, with no encoding. This break moves the Date Submitted
        ' caption onto its own line below the approval picker.
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 12194, 69, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Caption for the submission-date picker, built with the same pattern used for every Label in
    ''' this file.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControllblDateSubmitted() As Global.System.Web.UI.WebControls.Label
        Dim ctrl As Global.System.Web.UI.WebControls.Label
        ctrl = New Global.System.Web.UI.WebControls.Label
        Me.lblDateSubmitted = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblDateSubmitted"
        ' View state is off because Text is assigned here on every request, so there is nothing to
        ' keep. Any text that page code sets later is not carried across a postback and has to be
        ' set again on each request.
        ctrl.EnableViewState = False
        ctrl.Text = "Date Submitted"
        ' A 100% width makes the label fill the width of its container. The actual pixel width
        ' therefore depends on the surrounding layout, not on this control.
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 12263, 163, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral12426() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 12426, 24, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Submission-date picker. It follows the dtDateApproved pattern and uses the same shared
    ''' calendar and time view, so a single popup serves all the date fields.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControldtDateSubmitted() As Global.Telerik.Web.UI.RadDateTimePicker
        Dim ctrl As Global.Telerik.Web.UI.RadDateTimePicker
        ctrl = New Global.Telerik.Web.UI.RadDateTimePicker
        Me.dtDateSubmitted = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "dtDateSubmitted"
        CType(ctrl, Global.Telerik.Web.UI.RadDatePicker).SharedCalendarID = "calOutPopup"
        ctrl.SharedTimeViewID = "timeView"
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 12450, 176, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral12626() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ' Break that ends the submission-date row before the quote-status caption.
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 12626, 69, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Caption for the quote-status combo. pnlQuote places the combo directly after it with no
    ''' literal between them.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControllblWorkorderQuoteStatusID() As Global.System.Web.UI.WebControls.Label
        Dim ctrl As Global.System.Web.UI.WebControls.Label
        ctrl = New Global.System.Web.UI.WebControls.Label
        Me.lblWorkorderQuoteStatusID = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblWorkorderQuoteStatusID"
        ctrl.EnableViewState = False
        ctrl.Text = "Quote Status"
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 12695, 174, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Quote-status combo, kept in cbWorkorderQuoteStatusID so page code can fill it and read the
    ''' selection.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControlcbWorkorderQuoteStatusID() As Global.Telerik.Web.UI.RadComboBox
        Dim ctrl As Global.Telerik.Web.UI.RadComboBox
        ctrl = New Global.Telerik.Web.UI.RadComboBox
        Me.cbWorkorderQuoteStatusID = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "cbWorkorderQuoteStatusID"
        ' With view state off, items added from code are not restored on postback. Page code must
        ' fill the list on every request, postbacks included, or it will be empty after a round
        ' trip.
        ctrl.EnableViewState = False
        ' MarkFirstMatch makes the combo highlight the first item whose text matches what the user
        ' types.
        ctrl.MarkFirstMatch = True
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 12869, 181, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral13050() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ' Each doubled quote in a VB string literal yields one quote character, so this emits <br
        ' class="titleUnderline" />. It splits the status row from the date rows below, and any
        ' visual underline comes from CSS that targets that class.
        ctrl = New Global.System.Web.UI.LiteralControl("<br class=""titleUnderline"" />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 13050, 123, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Caption for the quote-request-date picker, the first field after the title-underline break.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControllblQuoteRequestDate() As Global.System.Web.UI.WebControls.Label
        Dim ctrl As Global.System.Web.UI.WebControls.Label
        ctrl = New Global.System.Web.UI.WebControls.Label
        Me.lblQuoteRequestDate = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblQuoteRequestDate"
        ctrl.EnableViewState = False
        ctrl.Text = "Quote Request Date"
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 13173, 169, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral13342() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 13342, 24, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Quote-request-date picker, stored in dtQuoteRequestDate and tied to the same shared calendar
    ''' and time view as the other pickers.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControldtQuoteRequestDate() As Global.Telerik.Web.UI.RadDateTimePicker
        Dim ctrl As Global.Telerik.Web.UI.RadDateTimePicker
        ctrl = New Global.Telerik.Web.UI.RadDateTimePicker
        Me.dtQuoteRequestDate = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "dtQuoteRequestDate"
        CType(ctrl, Global.Telerik.Web.UI.RadDatePicker).SharedCalendarID = "calOutPopup"
        ctrl.SharedTimeViewID = "timeView"
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 13366, 179, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral13545() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        ' Break that ends the request-date row before the valid-until caption.
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 13545, 69, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Caption for the valid-until-date picker.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControllblValidUntilDate() As Global.System.Web.UI.WebControls.Label
        Dim ctrl As Global.System.Web.UI.WebControls.Label
        ctrl = New Global.System.Web.UI.WebControls.Label
        Me.lblValidUntilDate = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblValidUntilDate"
        ctrl.EnableViewState = False
        ctrl.Text = "Valid Until Date"
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 13614, 165, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral13779() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 13779, 24, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Valid-until-date picker, the last input that pnlQuote adds.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControldtValidUntilDate() As Global.Telerik.Web.UI.RadDateTimePicker
        Dim ctrl As Global.Telerik.Web.UI.RadDateTimePicker
        ctrl = New Global.Telerik.Web.UI.RadDateTimePicker
        Me.dtValidUntilDate = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "dtValidUntilDate"
        CType(ctrl, Global.Telerik.Web.UI.RadDatePicker).SharedCalendarID = "calOutPopup"
        ctrl.SharedTimeViewID = "timeView"
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 13803, 177, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral13980() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        ' Closing break and last child of pnlQuote. It separates the panel's final picker from
        ' whatever the page renders after the panel.
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 13980, 42, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the quote panel and fills it: it creates the Panel, stores it in pnlQuote, then calls
    ''' each child builder in turn and passes its result to AddParsedSubObject. The panel gets 27
    ''' children. The first ten come from the __Build builders for the preparer, introduction and
    ''' approval-caption items, and the last seventeen from builders in this file. The call order
    ''' sets the child order and so the render order, so a new field must be inserted at the
    ''' matching point.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControlpnlQuote() As Global.System.Web.UI.WebControls.Panel
        Dim ctrl As Global.System.Web.UI.WebControls.Panel
        ctrl = New Global.System.Web.UI.WebControls.Panel
        Me.pnlQuote = ctrl
        ' Setting TemplateControl associates the panel with this page as the template that owns
        ' it, as the two literals at 287 and 296 also do.
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "pnlQuote"
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        Dim target As Global.System.Web.UI.LiteralControl
        target = Me.__BuildControl__control22
        ' IParserAccessor.AddParsedSubObject on a Control appends the object to its Controls
        ' collection. Literals and web controls are therefore added the same way, one after
        ' another.
        Dim parser As Global.System.Web.UI.IParserAccessor = CType(ctrl, Global.System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(target)
        Dim target1 As Global.System.Web.UI.WebControls.Label
        target1 = Me.__BuildControllblPreparedByID
        parser.AddParsedSubObject(target1)
        Dim target2 As Global.System.Web.UI.LiteralControl
        target2 = Me.__BuildControl__control23
        parser.AddParsedSubObject(target2)
        Dim target3 As Global.Telerik.Web.UI.RadComboBox
        target3 = Me.__BuildControlcbPreparedByID
        parser.AddParsedSubObject(target3)
        Dim target4 As Global.System.Web.UI.LiteralControl
        target4 = Me.__BuildControl__control24
        parser.AddParsedSubObject(target4)
        Dim target5 As Global.System.Web.UI.WebControls.Label
        target5 = Me.__BuildControllblIntroduction
        parser.AddParsedSubObject(target5)
        Dim target6 As Global.System.Web.UI.WebControls.TextBox
        target6 = Me.__BuildControledIntroduction
        parser.AddParsedSubObject(target6)
        Dim target7 As Global.System.Web.UI.LiteralControl
        target7 = Me.__BuildControl__control25
        parser.AddParsedSubObject(target7)
        Dim target8 As Global.System.Web.UI.WebControls.Label
        target8 = Me.__BuildControllblDateApproved
        parser.AddParsedSubObject(target8)
        Dim target9 As Global.System.Web.UI.LiteralControl
        target9 = Me.__BuildControl__control26
        parser.AddParsedSubObject(target9)
        Dim target10 As Global.Telerik.Web.UI.RadDateTimePicker
        ' Each builder call both creates a child and sets its page field, so fields such as
        ' dtDateApproved and cbWorkorderQuoteStatusID are set as a side effect of building the
        ' panel.
        target10 = Me.BuildControldtDateApproved
        parser.AddParsedSubObject(target10)
        Dim target11 As Global.System.Web.UI.LiteralControl
        target11 = Me.BuildLiteral12194
        parser.AddParsedSubObject(target11)
        Dim target12 As Global.System.Web.UI.WebControls.Label
        target12 = Me.BuildControllblDateSubmitted
        parser.AddParsedSubObject(target12)
        Dim target13 As Global.System.Web.UI.LiteralControl
        target13 = Me.BuildLiteral12426
        parser.AddParsedSubObject(target13)
        Dim target14 As Global.Telerik.Web.UI.RadDateTimePicker
        target14 = Me.BuildControldtDateSubmitted
        parser.AddParsedSubObject(target14)
        Dim target15 As Global.System.Web.UI.LiteralControl
        target15 = Me.BuildLiteral12626
        parser.AddParsedSubObject(target15)
        Dim target16 As Global.System.Web.UI.WebControls.Label
        target16 = Me.BuildControllblWorkorderQuoteStatusID
        parser.AddParsedSubObject(target16)
        Dim target17 As Global.Telerik.Web.UI.RadComboBox
        ' The combo follows its caption with no break between them, and the title-underline
        ' literal comes next, so the status row sits just above that divider.
        target17 = Me.BuildControlcbWorkorderQuoteStatusID
        parser.AddParsedSubObject(target17)
        Dim target18 As Global.System.Web.UI.LiteralControl
        target18 = Me.BuildLiteral13050
        parser.AddParsedSubObject(target18)
        Dim target19 As Global.System.Web.UI.WebControls.Label
        target19 = Me.BuildControllblQuoteRequestDate
        parser.AddParsedSubObject(target19)
        Dim target20 As Global.System.Web.UI.LiteralControl
        target20 = Me.BuildLiteral13342
        parser.AddParsedSubObject(target20)
        Dim target21 As Global.Telerik.Web.UI.RadDateTimePicker
        target21 = Me.BuildControldtQuoteRequestDate
        parser.AddParsedSubObject(target21)
        Dim target22 As Global.System.Web.UI.LiteralControl
        target22 = Me.BuildLiteral13545
        parser.AddParsedSubObject(target22)
        Dim target23 As Global.System.Web.UI.WebControls.Label
        target23 = Me.BuildControllblValidUntilDate
        parser.AddParsedSubObject(target23)
        Dim target24 As Global.System.Web.UI.LiteralControl
        target24 = Me.BuildLiteral13779
        parser.AddParsedSubObject(target24)
        Dim target25 As Global.Telerik.Web.UI.RadDateTimePicker
        target25 = Me.BuildControldtValidUntilDate
        parser.AddParsedSubObject(target25)
        Dim target26 As Global.System.Web.UI.LiteralControl
        target26 = Me.BuildLiteral13980
        parser.AddParsedSubObject(target26)
        ' The trace call comes after all 27 children have been added and passes the panel itself.
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 10742, 3292, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Like the literal at 296, this break sets TemplateControl to the page, which the literals
    ''' nested in pnlQuote do not. Both emit a single break.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLiteral14034() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        ctrl.TemplateControl = Me
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 14034, 6, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral14078() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        ctrl.TemplateControl = Me
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 14078, 6, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Break placed before the PM-active checkbox.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLiteral14134() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 14134, 87, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Checkbox for the PM active flag. The leading space in " Active" separates the caption from
    ''' the box.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControlckPMActive() As Global.System.Web.UI.WebControls.CheckBox
        Dim ctrl As Global.System.Web.UI.WebControls.CheckBox
        ctrl = New Global.System.Web.UI.WebControls.CheckBox
        Me.ckPMActive = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "ckPMActive"
        ctrl.Text = " Active"
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        ' With view state off, the checked state on a postback comes only from the posted form
        ' data.
        ctrl.EnableViewState = False
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 14221, 159, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral14380() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 14380, 69, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Caption for the generate-span value. The span is entered as a number in edPMGenerateSpan
    ''' plus a unit in cbPMGenerateSpanUnit.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControllblPMGenerateSpan() As Global.System.Web.UI.WebControls.Label
        Dim ctrl As Global.System.Web.UI.WebControls.Label
        ctrl = New Global.System.Web.UI.WebControls.Label
        Me.lblPMGenerateSpan = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblPMGenerateSpan"
        ctrl.EnableViewState = False
        ctrl.Text = "Generate Span"
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 14449, 179, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral14628() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 14628, 97, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' The span text box keeps its default view state, unlike the labels and combos here. Its text
    ''' still posts back in the form data, and view state holds the previous value that the text box
    ''' compares against when detecting a change.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControledPMGenerateSpan() As Global.System.Web.UI.WebControls.TextBox
        Dim ctrl As Global.System.Web.UI.WebControls.TextBox
        ctrl = New Global.System.Web.UI.WebControls.TextBox
        Me.edPMGenerateSpan = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "edPMGenerateSpan"
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 14725, 103, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral14828() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 14828, 104, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Unit combo for the generate span. View state is off, so its items must be supplied again on
    ''' every request.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControlcbPMGenerateSpanUnit() As Global.Telerik.Web.UI.RadComboBox
        Dim ctrl As Global.Telerik.Web.UI.RadComboBox
        ctrl = New Global.Telerik.Web.UI.RadComboBox
        Me.cbPMGenerateSpanUnit = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "cbPMGenerateSpanUnit"
        ctrl.EnableViewState = False
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        ctrl.MarkFirstMatch = True
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 14932, 198, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral15130() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 15130, 121, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' The threshold fields repeat the generate-span layout: caption, break, text box, break, unit
    ''' combo.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControllblPMThresholdSpan() As Global.System.Web.UI.WebControls.Label
        Dim ctrl As Global.System.Web.UI.WebControls.Label
        ctrl = New Global.System.Web.UI.WebControls.Label
        Me.lblPMThresholdSpan = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblPMThresholdSpan"
        ctrl.EnableViewState = False
        ctrl.Text = "Threshold Span"
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 15251, 181, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral15432() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 15432, 97, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Threshold-span text box. Like edPMGenerateSpan it keeps view state, and it is stored in
    ''' edPMThresholdSpan for page code to read.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControledPMThresholdSpan() As Global.System.Web.UI.WebControls.TextBox
        Dim ctrl As Global.System.Web.UI.WebControls.TextBox
        ctrl = New Global.System.Web.UI.WebControls.TextBox
        Me.edPMThresholdSpan = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "edPMThresholdSpan"
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 15529, 104, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral15633() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 15633, 104, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Unit combo for the threshold span, with the same fill-every-request rule as the other combos
    ''' that have view state disabled.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControlcbPMThresholdSpanUnit() As Global.Telerik.Web.UI.RadComboBox
        Dim ctrl As Global.Telerik.Web.UI.RadComboBox
        ctrl = New Global.Telerik.Web.UI.RadComboBox
        Me.cbPMThresholdSpanUnit = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "cbPMThresholdSpanUnit"
        ctrl.EnableViewState = False
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        ctrl.MarkFirstMatch = True
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 15737, 199, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral15936() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ' Two breaks, which leave a blank line between the span fields and the day-of-week row.
        ctrl = New Global.System.Web.UI.LiteralControl("<br /><br />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 15936, 175, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Unlike the other captions, this one ends in a colon and is followed by a non-breaking space
    ''' rather than a line break, so it shares a line with its combo when the layout allows.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControllblPMDayOfTheWeek() As Global.System.Web.UI.WebControls.Label
        Dim ctrl As Global.System.Web.UI.WebControls.Label
        ctrl = New Global.System.Web.UI.WebControls.Label
        Me.lblPMDayOfTheWeek = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblPMDayOfTheWeek"
        ctrl.EnableViewState = False
        ctrl.Text = "Day of the Week:"
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 16111, 179, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral16290() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ' The non-breaking space keeps a visible gap between the day-of-week caption and its
        ' combo, which a normal space could lose to whitespace collapsing.
        ctrl = New Global.System.Web.UI.LiteralControl("&nbsp;")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 16290, 18, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Day-of-week combo, stored in cbPMDayOfTheWeek. It has view state disabled and MarkFirstMatch
    ''' on, like the unit combos.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControlcbPMDayOfTheWeek() As Global.Telerik.Web.UI.RadComboBox
        Dim ctrl As Global.Telerik.Web.UI.RadComboBox
        ctrl = New Global.Telerik.Web.UI.RadComboBox
        Me.cbPMDayOfTheWeek = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "cbPMDayOfTheWeek"
        ctrl.EnableViewState = False
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        ctrl.MarkFirstMatch = True
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 16308, 178, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral16486() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        ' Break that ends the day-of-week row.
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 16486, 69, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Caption for the next-service-date picker.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControllblPMNextServiceDate() As Global.System.Web.UI.WebControls.Label
        Dim ctrl As Global.System.Web.UI.WebControls.Label
        ctrl = New Global.System.Web.UI.WebControls.Label
        Me.lblPMNextServiceDate = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblPMNextServiceDate"
        ctrl.EnableViewState = False
        ctrl.Text = "Next Service Date"
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 16555, 185, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral16740() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 16740, 24, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Next-service-date picker, stored in dtPMNextServiceDate and using the shared calendar and
    ''' time view.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControldtPMNextServiceDate() As Global.Telerik.Web.UI.RadDateTimePicker
        Dim ctrl As Global.Telerik.Web.UI.RadDateTimePicker
        ctrl = New Global.Telerik.Web.UI.RadDateTimePicker
        Me.dtPMNextServiceDate = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "dtPMNextServiceDate"
        CType(ctrl, Global.Telerik.Web.UI.RadDatePicker).SharedCalendarID = "calOutPopup"
        ctrl.SharedTimeViewID = "timeView"
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 16764, 180, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral16944() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 16944, 69, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Caption for the stop-generating-date picker. Its Text is shown exactly as written here.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControllblPMStopGeneratingDate() As Global.System.Web.UI.WebControls.Label
        Dim ctrl As Global.System.Web.UI.WebControls.Label
        ctrl = New Global.System.Web.UI.WebControls.Label
        Me.lblPMStopGeneratingDate = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblPMStopGeneratingDate"
        ctrl.EnableViewState = False
        ctrl.Text = "Stop Genering Date"
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 17013, 191, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral17204() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 17204, 24, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Stop-generating-date picker, the last of the six pickers that share "calOutPopup" and
    ''' "timeView".
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControldtPMStopGeneratingDate() As Global.Telerik.Web.UI.RadDateTimePicker
        Dim ctrl As Global.Telerik.Web.UI.RadDateTimePicker
        ctrl = New Global.Telerik.Web.UI.RadDateTimePicker
        Me.dtPMStopGeneratingDate = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "dtPMStopGeneratingDate"
        CType(ctrl, Global.Telerik.Web.UI.RadDatePicker).SharedCalendarID = "calOutPopup"
        ctrl.SharedTimeViewID = "timeView"
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 17228, 183, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral17411() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ' A second title-underline break, which separates the schedule dates from the
        ' workorder-status row below.
        ctrl = New Global.System.Web.UI.LiteralControl("<br class=""titleUnderline"" />")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 17411, 123, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' This caption is a LinkButton rather than a Label, so it renders as a clickable link that
    ''' posts the form back. It is stored in btnPMWorkorderStatusID.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControlbtnPMWorkorderStatusID() As Global.System.Web.UI.WebControls.LinkButton
        Dim ctrl As Global.System.Web.UI.WebControls.LinkButton
        ctrl = New Global.System.Web.UI.WebControls.LinkButton
        Me.btnPMWorkorderStatusID = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnPMWorkorderStatusID"
        ctrl.EnableViewState = False
        ctrl.Text = "Workorder Status"
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 17534, 147, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral17681() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ' Non-breaking space between the status link and its combo, matching the day-of-week row.
        ctrl = New Global.System.Web.UI.LiteralControl("&nbsp;")
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 17681, 18, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Workorder-status combo. Unlike the other combos, it shows a more-results box and gets its
    ''' items through the ItemsRequested event.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControlcbPMWorkorderStatusID() As Global.Telerik.Web.UI.RadComboBox
        Dim ctrl As Global.Telerik.Web.UI.RadComboBox
        ctrl = New Global.Telerik.Web.UI.RadComboBox
        Me.cbPMWorkorderStatusID = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "cbPMWorkorderStatusID"
        ctrl.EnableViewState = False
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100, Global.System.Web.UI.WebControls.UnitType.Percentage)
        ' ShowMoreResultsBox adds a footer area to the dropdown that reports whether more results
        ' can be requested.
        ctrl.ShowMoreResultsBox = True
        ctrl.MarkFirstMatch = True
        ' ItemsRequested is raised when the combo asks the server for items, and
        ' cbPMWorkorderStatus_ItemsRequested fills the list for that request. With view state off,
        ' items not re-added this way or by other page code do not persist across postbacks.
        AddHandler ctrl.ItemsRequested, AddressOf Me.cbPMWorkorderStatus_ItemsRequested
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 17699, 263, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral17962() As Global.System.Web.UI.LiteralControl
        Dim ctrl As Global.System.Web.UI.LiteralControl
        ctrl = New Global.System.Web.UI.LiteralControl("<br />")
        ' Final break after the workorder-status combo, closing this run of fields.
        Me.PageInspectorSetTraceData(New Object() {ctrl, Nothing, 17962, 42, True})
        Return ctrl
    End Function

End Class
End Namespace
