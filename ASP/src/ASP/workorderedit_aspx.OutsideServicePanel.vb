Option Strict On
Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
Partial Public Class workorderedit_aspx
  Inherits WorkorderEdit

  ''' <summary>
  ''' DebuggerNonUserCode makes the debugger step over these builders. Each literal builder creates
  ''' one LiteralControl, records it for the page inspector and returns it for the caller to place.
  ''' </summary>
  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral1() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    ' traceData has five slots, indexes 0 to 4. Slot 1 is never assigned and stays Nothing. Slot 4
    ' is True for every literal in this file and False for every other control.
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 75736
    traceData(3) = 14
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral2() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 75773
    traceData(3) = 14
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral3() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 75832
    traceData(3) = 18
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral4() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 75889
    traceData(3) = 180
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControllbSentTo() As LinkButton
    ' The new button is stored in lbSentTo first, so any page code using that field gets the same
    ' instance that goes into the panel.
    Dim ctrl As LinkButton = New LinkButton()
    lbSentTo = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "lbSentTo"
    ' The link text starts empty and is not kept in view state. Whatever code sets it must do so
    ' on every request, postbacks included, or the text disappears.
    ctrl.EnableViewState = False
    ctrl.Text = ""
    ' The 100 percent width makes the field fill the element that contains it. Changing it here
    ' alters the layout of every row that depends on it.
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 76069
    traceData(3) = 180
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral5() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 76249
    traceData(3) = 34
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlcbSentTo() As RadComboBox
    Dim ctrl As RadComboBox = New RadComboBox()
    ' The combo box is stored in cbSentTo before it is configured. The ItemsRequested handler and
    ' other page code reach it through that field.
    cbSentTo = ctrl
    ' ApplyStyleSheetSkin runs before the property assignments below, so the values set here
    ' override any skin for this control. Calling it later would let the skin overwrite them.
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "cbSentTo"
    ' With view state off, items added to this box on the server are not kept across postbacks.
    ' The items have to be supplied again on each request that needs them.
    ctrl.EnableViewState = False
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    ' ShowMoreResultsBox shows the box the user clicks to ask for further results. MarkFirstMatch
    ' highlights the first item that matches what the user has typed.
    ctrl.ShowMoreResultsBox = True
    ctrl.MarkFirstMatch = True
    ' The handler is attached before the box is added to the panel, so it is in place before any
    ' item request can be raised.
    AddHandler ctrl.ItemsRequested, AddressOf Me.cbSentTo_ItemsRequested
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 76283
    traceData(3) = 271
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral6() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 76554
    traceData(3) = 117
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLabel21() As Label
    Dim ctrl As Label = New Label()
    Label21 = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "Label21"
    ' Labels in this panel start with empty text and have view state off. Their text must be
    ' assigned on every request, including postbacks.
    ctrl.EnableViewState = False
    ctrl.Text = ""
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 76671
    traceData(3) = 179
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControledRMA() As TextBox
    Dim ctrl As TextBox = New TextBox()
    ' The text box is stored in edRMA before any property is set. Page code reading the RMA number
    ' uses this field.
    edRMA = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "edRMA"
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    ' Even with view state off, a text box takes its text from the posted form on a postback. Only
    ' the stored copy is dropped, and that copy is what the control compares against when deciding
    ' whether the text changed.
    ctrl.EnableViewState = False
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 76850
    traceData(3) = 128
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral7() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 76978
    traceData(3) = 117
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLabel22() As Label
    Dim ctrl As Label = New Label()
    Label22 = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "Label22"
    ctrl.EnableViewState = False
    ctrl.Text = ""
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 77095
    traceData(3) = 180
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControledRepairCost() As TextBox
    Dim ctrl As TextBox = New TextBox()
    edRepairCost = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "edRepairCost"
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    ' The cost and price boxes take free text. The value reaches the page as a string, and nothing
    ' in this builder restricts it to a number.
    ctrl.EnableViewState = False
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 77275
    traceData(3) = 176
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral8() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 77451
    traceData(3) = 117
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLabel23() As Label
    Dim ctrl As Label = New Label()
    Label23 = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "Label23"
    ctrl.EnableViewState = False
    ctrl.Text = ""
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 77568
    traceData(3) = 181
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControledRepairPrice() As TextBox
    Dim ctrl As TextBox = New TextBox()
    edRepairPrice = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "edRepairPrice"
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    ctrl.EnableViewState = False
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 77749
    traceData(3) = 177
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral9() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 77926
    traceData(3) = 203
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLinkButton2() As LinkButton
    Dim ctrl As LinkButton = New LinkButton()
    LinkButton2 = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "LinkButton2"
    ctrl.EnableViewState = False
    ctrl.Text = ""
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 78129
    traceData(3) = 184
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral10() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 78313
    traceData(3) = 34
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlcbSentVia() As RadComboBox
    Dim ctrl As RadComboBox = New RadComboBox()
    cbSentVia = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "cbSentVia"
    ctrl.EnableViewState = False
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    ctrl.ShowMoreResultsBox = True
    ctrl.MarkFirstMatch = True
    ' Mirrors cbSentTo: the carrier box also has its view state off and gets its items from its
    ' own ItemsRequested handler. The same rules apply when changing either box.
    AddHandler ctrl.ItemsRequested, AddressOf Me.cbSentVia_ItemsRequested
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 78347
    traceData(3) = 273
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral11() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 78620
    traceData(3) = 117
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLabel24() As Label
    Dim ctrl As Label = New Label()
    Label24 = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "Label24"
    ctrl.EnableViewState = False
    ctrl.Text = ""
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 78737
    traceData(3) = 184
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControledTrackingNumber() As TextBox
    Dim ctrl As TextBox = New TextBox()
    edTrackingNumber = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "edTrackingNumber"
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    ctrl.EnableViewState = False
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 78921
    traceData(3) = 180
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral12() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 79101
    traceData(3) = 117
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLabel25() As Label
    Dim ctrl As Label = New Label()
    Label25 = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "Label25"
    ctrl.EnableViewState = False
    ctrl.Text = ""
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 79218
    traceData(3) = 182
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControledShippingCost() As TextBox
    Dim ctrl As TextBox = New TextBox()
    edShippingCost = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "edShippingCost"
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    ctrl.EnableViewState = False
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 79400
    traceData(3) = 178
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral13() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 79578
    traceData(3) = 117
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLabel26() As Label
    Dim ctrl As Label = New Label()
    Label26 = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "Label26"
    ctrl.EnableViewState = False
    ctrl.Text = ""
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 79695
    traceData(3) = 183
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControledShippingPrice() As TextBox
    Dim ctrl As TextBox = New TextBox()
    edShippingPrice = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "edShippingPrice"
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    ctrl.EnableViewState = False
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 79878
    traceData(3) = 179
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral14() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 80057
    traceData(3) = 203
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLabel27() As Label
    Dim ctrl As Label = New Label()
    Label27 = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "Label27"
    ctrl.EnableViewState = False
    ctrl.Text = ""
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 80260
    traceData(3) = 178
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral15() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 80438
    traceData(3) = 40
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControldtSent() As RadDateTimePicker
    ' The date pickers leave EnableViewState at its default. They are the only fields in this
    ' panel that do not switch it off.
    Dim ctrl As RadDateTimePicker = New RadDateTimePicker()
    ' Stores the sent-date picker in dtSent. Page code reads and writes the sent date through this
    ' field.
    dtSent = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "dtSent"
    ctrl.SharedCalendarID = ""
    ctrl.SharedTimeViewID = ""
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 80478
    traceData(3) = 162
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral16() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 80640
    traceData(3) = 117
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLabel28() As Label
    Dim ctrl As Label = New Label()
    Label28 = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "Label28"
    ctrl.EnableViewState = False
    ctrl.Text = ""
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 80757
    traceData(3) = 177
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral17() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 80934
    traceData(3) = 40
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControldtETA() As RadDateTimePicker
    Dim ctrl As RadDateTimePicker = New RadDateTimePicker()
    ' Stores the expected-date picker in dtETA. It is built the same way as dtSent, so a change to
    ' one picker's setup usually belongs in all three.
    dtETA = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "dtETA"
    ctrl.SharedCalendarID = ""
    ctrl.SharedTimeViewID = ""
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 80974
    traceData(3) = 161
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral18() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 81135
    traceData(3) = 117
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLabel29() As Label
    Dim ctrl As Label = New Label()
    Label29 = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "Label29"
    ctrl.EnableViewState = False
    ctrl.Text = ""
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 81252
    traceData(3) = 182
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral19() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 81434
    traceData(3) = 40
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControldtReturned() As RadDateTimePicker
    Dim ctrl As RadDateTimePicker = New RadDateTimePicker()
    ' Stores the returned-date picker in dtReturned. It is the third picker with the same setup.
    dtReturned = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "dtReturned"
    ctrl.SharedCalendarID = ""
    ctrl.SharedTimeViewID = ""
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 81474
    traceData(3) = 203
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral20() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 81677
    traceData(3) = 217
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLabel30() As Label
    Dim ctrl As Label = New Label()
    Label30 = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "Label30"
    ctrl.EnableViewState = False
    ctrl.Text = ""
    ctrl.Width = New Unit(100.0R, UnitType.Percentage)
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 81894
    traceData(3) = 167
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral21() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 82061
    traceData(3) = 26
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControledOutsideServiceNotes() As TextBox
    Dim ctrl As TextBox = New TextBox()
    ' Stores the notes box in edOutsideServiceNotes. Its view state is off like the other text
    ' boxes, so on postback its text again comes from the posted form.
    edOutsideServiceNotes = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "edOutsideServiceNotes"
    ctrl.EnableViewState = False
    ' Rows takes effect only because TextMode is MultiLine. A single-line box ignores it.
    ctrl.Rows = 10
    ctrl.TextMode = TextBoxMode.MultiLine
    ' The width here is 98 percent, unlike the 100 percent used by the other fields in the panel.
    ctrl.Width = New Unit(98.0R, UnitType.Percentage)
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 82087
    traceData(3) = 165
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral22() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 82252
    traceData(3) = 46
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  ''' <summary>
  ''' Builds the outside-service panel and every control in it. Children are added in the order they
  ''' appear below, and that order is the order they render in. Moving one AddParsedSubObject call
  ''' moves that field on the page.
  ''' </summary>
  <DebuggerNonUserCode()>
  Private Function __BuildControlospanel() As Panel
    Dim ctrl As Panel = New Panel()
    ospanel = ctrl
    ctrl.ApplyStyleSheetSkin(Me)
    ctrl.ID = "ospanel"
    Dim lit4 As LiteralControl = __BuildControlLiteral4()
    ' Each child is added through IParserAccessor, the same way parsed markup would add it. Each
    ' literal sits between two controls, so a literal moves together with the controls on either
    ' side of it.
    Dim parser As IParserAccessor = ctrl
    parser.AddParsedSubObject(lit4)
    Dim ctlLbSentTo As LinkButton = __BuildControllbSentTo()
    parser.AddParsedSubObject(ctlLbSentTo)
    Dim lit5 As LiteralControl = __BuildControlLiteral5()
    parser.AddParsedSubObject(lit5)
    Dim ctlCbSentTo As RadComboBox = __BuildControlcbSentTo()
    parser.AddParsedSubObject(ctlCbSentTo)
    Dim lit6 As LiteralControl = __BuildControlLiteral6()
    parser.AddParsedSubObject(lit6)
    Dim ctlLabel21 As Label = __BuildControlLabel21()
    parser.AddParsedSubObject(ctlLabel21)
    Dim ctlEdRMA As TextBox = __BuildControledRMA()
    parser.AddParsedSubObject(ctlEdRMA)
    Dim lit7 As LiteralControl = __BuildControlLiteral7()
    parser.AddParsedSubObject(lit7)
    Dim ctlLabel22 As Label = __BuildControlLabel22()
    parser.AddParsedSubObject(ctlLabel22)
    Dim ctlEdRepairCost As TextBox = __BuildControledRepairCost()
    parser.AddParsedSubObject(ctlEdRepairCost)
    Dim lit8 As LiteralControl = __BuildControlLiteral8()
    parser.AddParsedSubObject(lit8)
    Dim ctlLabel23 As Label = __BuildControlLabel23()
    parser.AddParsedSubObject(ctlLabel23)
    Dim ctlEdRepairPrice As TextBox = __BuildControledRepairPrice()
    parser.AddParsedSubObject(ctlEdRepairPrice)
    Dim lit9 As LiteralControl = __BuildControlLiteral9()
    parser.AddParsedSubObject(lit9)
    Dim ctlLinkButton2 As LinkButton = __BuildControlLinkButton2()
    parser.AddParsedSubObject(ctlLinkButton2)
    Dim lit10 As LiteralControl = __BuildControlLiteral10()
    parser.AddParsedSubObject(lit10)
    Dim ctlCbSentVia As RadComboBox = __BuildControlcbSentVia()
    parser.AddParsedSubObject(ctlCbSentVia)
    Dim lit11 As LiteralControl = __BuildControlLiteral11()
    parser.AddParsedSubObject(lit11)
    Dim ctlLabel24 As Label = __BuildControlLabel24()
    parser.AddParsedSubObject(ctlLabel24)
    Dim ctlEdTrackingNumber As TextBox = __BuildControledTrackingNumber()
    parser.AddParsedSubObject(ctlEdTrackingNumber)
    Dim lit12 As LiteralControl = __BuildControlLiteral12()
    parser.AddParsedSubObject(lit12)
    Dim ctlLabel25 As Label = __BuildControlLabel25()
    parser.AddParsedSubObject(ctlLabel25)
    Dim ctlEdShippingCost As TextBox = __BuildControledShippingCost()
    parser.AddParsedSubObject(ctlEdShippingCost)
    Dim lit13 As LiteralControl = __BuildControlLiteral13()
    parser.AddParsedSubObject(lit13)
    Dim ctlLabel26 As Label = __BuildControlLabel26()
    parser.AddParsedSubObject(ctlLabel26)
    Dim ctlEdShippingPrice As TextBox = __BuildControledShippingPrice()
    parser.AddParsedSubObject(ctlEdShippingPrice)
    Dim lit14 As LiteralControl = __BuildControlLiteral14()
    parser.AddParsedSubObject(lit14)
    ' Label27, Label28 and Label29 each come before their date picker, with one literal between
    ' label and picker. When reordering, keep each label, literal and picker together.
    Dim ctlLabel27 As Label = __BuildControlLabel27()
    parser.AddParsedSubObject(ctlLabel27)
    Dim lit15 As LiteralControl = __BuildControlLiteral15()
    parser.AddParsedSubObject(lit15)
    Dim ctlDtSent As RadDateTimePicker = __BuildControldtSent()
    parser.AddParsedSubObject(ctlDtSent)
    Dim lit16 As LiteralControl = __BuildControlLiteral16()
    parser.AddParsedSubObject(lit16)
    Dim ctlLabel28 As Label = __BuildControlLabel28()
    parser.AddParsedSubObject(ctlLabel28)
    Dim lit17 As LiteralControl = __BuildControlLiteral17()
    parser.AddParsedSubObject(lit17)
    Dim ctlDtETA As RadDateTimePicker = __BuildControldtETA()
    parser.AddParsedSubObject(ctlDtETA)
    Dim lit18 As LiteralControl = __BuildControlLiteral18()
    parser.AddParsedSubObject(lit18)
    Dim ctlLabel29 As Label = __BuildControlLabel29()
    parser.AddParsedSubObject(ctlLabel29)
    Dim lit19 As LiteralControl = __BuildControlLiteral19()
    parser.AddParsedSubObject(lit19)
    Dim ctlDtReturned As RadDateTimePicker = __BuildControldtReturned()
    parser.AddParsedSubObject(ctlDtReturned)
    Dim lit20 As LiteralControl = __BuildControlLiteral20()
    parser.AddParsedSubObject(lit20)
    Dim ctlLabel30 As Label = __BuildControlLabel30()
    parser.AddParsedSubObject(ctlLabel30)
    Dim lit21 As LiteralControl = __BuildControlLiteral21()
    parser.AddParsedSubObject(lit21)
    Dim ctlEdOutsideServiceNotes As TextBox = __BuildControledOutsideServiceNotes()
    parser.AddParsedSubObject(ctlEdOutsideServiceNotes)
    Dim lit22 As LiteralControl = __BuildControlLiteral22()
    parser.AddParsedSubObject(lit22)
    ' The panel records its own trace entry only after all its children have been built and added.
    ' Their entries are therefore recorded before the panel's.
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 75850
    traceData(3) = 6460
    traceData(4) = False
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

  ''' <summary>
  ''' Built the same way as the literals inside the panel. Its placement is decided by whichever
  ''' builder calls it.
  ''' </summary>
  <DebuggerNonUserCode()>
  Private Function __BuildControlLiteral23() As LiteralControl
    Dim ctrl As LiteralControl = New LiteralControl("")
    Dim traceData(4) As Object
    traceData(0) = ctrl
    traceData(2) = 82310
    traceData(3) = 14
    traceData(4) = True
    Me.__PageInspector_SetTraceData(traceData)
    Return ctrl
  End Function

End Class
End Namespace
