Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Partial Public Class loanitemedit_aspx
    Inherits LoanItemEdit
    Implements System.Web.IHttpHandler

    ''' <summary>
    ''' Shared by every instance of the page, so the dependency list is built once per application
    ''' domain rather than once per request.
    ''' </summary>
    Private Shared initialized As Boolean
    ''' <summary>
    ''' Set by the first constructor call; FrameworkInitialize reads it later and relies on that
    ''' call having already run.
    ''' </summary>
    Private Shared fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' The virtual path must be set before the dependency list is built, because the list also
        ' starts with this page's own path.
        Me.AppRelativeVirtualPath = "~/loanitemedit.aspx"
        ' Nothing locks this check. Two first requests arriving together may both build the list,
        ' and the last one to write it keeps its copy.
        If Not initialized Then
            Dim dependencies(3) As String
            dependencies(0) = "~/loanitemedit.aspx"
            dependencies(1) = ""
            dependencies(2) = ""
            dependencies(3) = ""
            fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            initialized = True
        End If
        ' ScriptTimeout is in seconds. It is set on every construction, not only the first, and
        ' ASP.NET applies it only when compilation debug mode is off.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral01() As LiteralControl
        Dim ctl As New LiteralControl("")
        ctl.TemplateControl = Me
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral02() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlPhErrors() As PlaceHolder
        Dim ctl As New PlaceHolder()
        ' Assigning the WithEvents field before anything else makes it point at the instance that
        ' ends up in the tree, so code-behind reading phErrors sees this control.
        phErrors = ctl
        ctl.ID = "phErrors"
        ' With view state off, error controls added here last only for the current response and
        ' must be added again on every request that should show them.
        ctl.EnableViewState = False
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral03() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlDivError() As HtmlGenericControl
        Dim ctl As New HtmlGenericControl("div")
        divError = ctl
        ctl.TemplateControl = Me
        ctl.ID = "divError"
        CType(ctl, IAttributeAccessor).SetAttribute("", "")
        ' Hidden by default: neither this div nor phErrors inside it renders until code sets
        ' Visible to True.
        ctl.Visible = False
        ' The order of AddParsedSubObject calls is the render order of the div's children.
        Dim literalBefore As LiteralControl = BuildLiteral02()
        Dim parser As IParserAccessor = ctl
        parser.AddParsedSubObject(literalBefore)
        Dim errorsHolder As PlaceHolder = BuildControlPhErrors()
        parser.AddParsedSubObject(errorsHolder)
        Dim literalAfter As LiteralControl = BuildLiteral03()
        parser.AddParsedSubObject(literalAfter)
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral04() As LiteralControl
        Dim ctl As New LiteralControl("")
        ctl.TemplateControl = Me
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral05() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlCkActive() As CheckBox
        Dim ctl As New CheckBox()
        ckActive = ctl
        ' The skin is applied first, so the explicit property sets below override any value the
        ' skin gives for the same property.
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "ckActive"
        ctl.Text = ""
        ctl.Width = New Unit(100, UnitType.Percentage)
        ' With view state off, the checked state on a postback comes only from the posted form, so
        ' any value set in code is lost unless it is set again on each request.
        ctl.EnableViewState = False
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral06() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlLabel2() As Label
        Dim ctl As New Label()
        Label2 = ctl
        ' Skin first, so the explicit Text and Width below win over the skin.
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "Label2"
        ctl.EnableViewState = False
        ctl.Text = ""
        ctl.Width = New Unit(100, UnitType.Percentage)
        ' This must match the ID of the TextBox exactly. The label renders as a label element
        ' pointing at that control's ClientID, and rendering throws if no control with this ID is
        ' found.
        ctl.AssociatedControlID = "edName"
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlEdName() As TextBox
        Dim ctl As New TextBox()
        edName = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "edName"
        ctl.Width = New Unit(100, UnitType.Percentage)
        ' TextBox reads its posted value on every postback, so user input still comes back without
        ' view state. Only values set in code and not posted back need resetting each request.
        ctl.EnableViewState = False
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral07() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlLabel9() As Label
        ' This is the only rate or field label in divC1 without AssociatedControlID, so it renders
        ' as a span and is not linked to cbRegion.
        Dim ctl As New Label()
        Label9 = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "Label9"
        ctl.EnableViewState = False
        ctl.Text = ""
        ctl.Width = New Unit(100, UnitType.Percentage)
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlCbRegion() As Telerik.Web.UI.RadComboBox
        Dim ctl As New Telerik.Web.UI.RadComboBox()
        cbRegion = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "cbRegion"
        ' With view state off, the combo's items do not survive a postback, so code that fills
        ' them must run on every request that needs them.
        ctl.EnableViewState = False
        ctl.Width = New Unit(100, UnitType.Percentage)
        ' Telerik option that highlights the first item matching the text as the user types.
        ctl.MarkFirstMatch = True
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral08() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlLabel1() As Label
        Dim ctl As New Label()
        Label1 = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "Label1"
        ctl.EnableViewState = False
        ctl.Text = ""
        ctl.Width = New Unit(100, UnitType.Percentage)
        ' Must equal edSerial's ID, otherwise rendering the label throws.
        ctl.AssociatedControlID = "edSerial"
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlEdSerial() As TextBox
        Dim ctl As New TextBox()
        edSerial = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "edSerial"
        ctl.Width = New Unit(100, UnitType.Percentage)
        ctl.EnableViewState = False
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral09() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlLabel3() As Label
        Dim ctl As New Label()
        Label3 = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "Label3"
        ctl.EnableViewState = False
        ctl.Text = ""
        ctl.Width = New Unit(100, UnitType.Percentage)
        ' Must equal edRateHour's ID, otherwise rendering the label throws.
        ctl.AssociatedControlID = "edRateHour"
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlEdRateHour() As TextBox
        Dim ctl As New TextBox()
        edRateHour = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "edRateHour"
        ctl.Width = New Unit(100, UnitType.Percentage)
        ctl.EnableViewState = False
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral10() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlLabel4() As Label
        Dim ctl As New Label()
        Label4 = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "Label4"
        ctl.EnableViewState = False
        ctl.Text = ""
        ctl.Width = New Unit(100, UnitType.Percentage)
        ' Must equal edRateHalfDay's ID, otherwise rendering the label throws.
        ctl.AssociatedControlID = "edRateHalfDay"
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlEdRateHalfDay() As TextBox
        Dim ctl As New TextBox()
        edRateHalfDay = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "edRateHalfDay"
        ctl.Width = New Unit(100, UnitType.Percentage)
        ctl.EnableViewState = False
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral11() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlLabel5() As Label
        Dim ctl As New Label()
        Label5 = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "Label5"
        ctl.EnableViewState = False
        ctl.Text = ""
        ctl.Width = New Unit(100, UnitType.Percentage)
        ' Must equal edRateDay's ID, otherwise rendering the label throws.
        ctl.AssociatedControlID = "edRateDay"
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlEdRateDay() As TextBox
        Dim ctl As New TextBox()
        edRateDay = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "edRateDay"
        ctl.Width = New Unit(100, UnitType.Percentage)
        ctl.EnableViewState = False
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral12() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlLabel6() As Label
        Dim ctl As New Label()
        Label6 = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "Label6"
        ctl.EnableViewState = False
        ctl.Text = ""
        ctl.Width = New Unit(100, UnitType.Percentage)
        ' Must equal edRateWeek's ID, otherwise rendering the label throws.
        ctl.AssociatedControlID = "edRateWeek"
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlEdRateWeek() As TextBox
        Dim ctl As New TextBox()
        edRateWeek = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "edRateWeek"
        ctl.Width = New Unit(100, UnitType.Percentage)
        ctl.EnableViewState = False
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral13() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlLabel7() As Label
        Dim ctl As New Label()
        Label7 = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "Label7"
        ctl.EnableViewState = False
        ctl.Text = ""
        ctl.Width = New Unit(100, UnitType.Percentage)
        ' Must equal edRateMonth's ID, otherwise rendering the label throws.
        ctl.AssociatedControlID = "edRateMonth"
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlEdRateMonth() As TextBox
        Dim ctl As New TextBox()
        edRateMonth = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "edRateMonth"
        ctl.Width = New Unit(100, UnitType.Percentage)
        ctl.EnableViewState = False
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral14() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlLabel8() As Label
        Dim ctl As New Label()
        Label8 = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "Label8"
        ctl.EnableViewState = False
        ctl.Text = ""
        ctl.Width = New Unit(100, UnitType.Percentage)
        ' Must equal edRateYear's ID, otherwise rendering the label throws.
        ctl.AssociatedControlID = "edRateYear"
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlEdRateYear() As TextBox
        Dim ctl As New TextBox()
        edRateYear = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "edRateYear"
        ctl.Width = New Unit(100, UnitType.Percentage)
        ctl.EnableViewState = False
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral15() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlDivC1() As HtmlGenericControl
        ' Holds, in render order: active flag, name, region, serial, then hourly, half-day, day,
        ' week, month and year rates. Each input follows its label.
        Dim ctl As New HtmlGenericControl("div")
        divC1 = ctl
        ctl.TemplateControl = Me
        ctl.ID = "divC1"
        Dim literalStart As LiteralControl = BuildLiteral05()
        Dim parser As IParserAccessor = ctl
        parser.AddParsedSubObject(literalStart)
        Dim activeBox As CheckBox = BuildControlCkActive()
        parser.AddParsedSubObject(activeBox)
        Dim literalName As LiteralControl = BuildLiteral06()
        parser.AddParsedSubObject(literalName)
        Dim nameLabel As Label = BuildControlLabel2()
        parser.AddParsedSubObject(nameLabel)
        Dim nameBox As TextBox = BuildControlEdName()
        parser.AddParsedSubObject(nameBox)
        Dim literalRegion As LiteralControl = BuildLiteral07()
        parser.AddParsedSubObject(literalRegion)
        Dim regionLabel As Label = BuildControlLabel9()
        parser.AddParsedSubObject(regionLabel)
        Dim regionCombo As Telerik.Web.UI.RadComboBox = BuildControlCbRegion()
        parser.AddParsedSubObject(regionCombo)
        Dim literalSerial As LiteralControl = BuildLiteral08()
        parser.AddParsedSubObject(literalSerial)
        Dim serialLabel As Label = BuildControlLabel1()
        parser.AddParsedSubObject(serialLabel)
        Dim serialBox As TextBox = BuildControlEdSerial()
        parser.AddParsedSubObject(serialBox)
        Dim literalHour As LiteralControl = BuildLiteral09()
        parser.AddParsedSubObject(literalHour)
        Dim hourLabel As Label = BuildControlLabel3()
        parser.AddParsedSubObject(hourLabel)
        Dim hourBox As TextBox = BuildControlEdRateHour()
        parser.AddParsedSubObject(hourBox)
        Dim literalHalfDay As LiteralControl = BuildLiteral10()
        parser.AddParsedSubObject(literalHalfDay)
        Dim halfDayLabel As Label = BuildControlLabel4()
        parser.AddParsedSubObject(halfDayLabel)
        Dim halfDayBox As TextBox = BuildControlEdRateHalfDay()
        parser.AddParsedSubObject(halfDayBox)
        Dim literalDay As LiteralControl = BuildLiteral11()
        parser.AddParsedSubObject(literalDay)
        Dim dayLabel As Label = BuildControlLabel5()
        parser.AddParsedSubObject(dayLabel)
        Dim dayBox As TextBox = BuildControlEdRateDay()
        parser.AddParsedSubObject(dayBox)
        Dim literalWeek As LiteralControl = BuildLiteral12()
        parser.AddParsedSubObject(literalWeek)
        Dim weekLabel As Label = BuildControlLabel6()
        parser.AddParsedSubObject(weekLabel)
        Dim weekBox As TextBox = BuildControlEdRateWeek()
        parser.AddParsedSubObject(weekBox)
        Dim literalMonth As LiteralControl = BuildLiteral13()
        parser.AddParsedSubObject(literalMonth)
        Dim monthLabel As Label = BuildControlLabel7()
        parser.AddParsedSubObject(monthLabel)
        Dim monthBox As TextBox = BuildControlEdRateMonth()
        parser.AddParsedSubObject(monthBox)
        Dim literalYear As LiteralControl = BuildLiteral14()
        parser.AddParsedSubObject(literalYear)
        Dim yearLabel As Label = BuildControlLabel8()
        parser.AddParsedSubObject(yearLabel)
        Dim yearBox As TextBox = BuildControlEdRateYear()
        parser.AddParsedSubObject(yearBox)
        Dim literalEnd As LiteralControl = BuildLiteral15()
        parser.AddParsedSubObject(literalEnd)
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral16() As LiteralControl
        Dim ctl As New LiteralControl("")
        ctl.TemplateControl = Me
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral17() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlLabel19() As Label
        Dim ctl As New Label()
        Label19 = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "Label19"
        ' Unlike the other labels, this one keeps view state, so a Text set in code survives
        ' postbacks without being set again.
        ctl.Text = ""
        ' Must equal edNotes' ID, otherwise rendering the label throws.
        ctl.AssociatedControlID = "edNotes"
        ctl.Width = New Unit(100, UnitType.Percentage)
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral18() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlEdNotes() As TextBox
        Dim ctl As New TextBox()
        edNotes = ctl
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "edNotes"
        ctl.Width = New Unit(100, UnitType.Percentage)
        ctl.EnableViewState = False
        ' Rows only takes effect because TextMode is MultiLine, which renders a textarea 10 lines
        ' high.
        ctl.Rows = 10
        ctl.TextMode = TextBoxMode.MultiLine
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral19() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlDivC2() As HtmlGenericControl
        Dim ctl As New HtmlGenericControl("div")
        divC2 = ctl
        ctl.TemplateControl = Me
        ctl.ID = "divC2"
        Dim literalStart As LiteralControl = BuildLiteral17()
        Dim parser As IParserAccessor = ctl
        parser.AddParsedSubObject(literalStart)
        Dim notesLabel As Label = BuildControlLabel19()
        parser.AddParsedSubObject(notesLabel)
        Dim literalMiddle As LiteralControl = BuildLiteral18()
        parser.AddParsedSubObject(literalMiddle)
        Dim notesBox As TextBox = BuildControlEdNotes()
        parser.AddParsedSubObject(notesBox)
        Dim literalEnd As LiteralControl = BuildLiteral19()
        parser.AddParsedSubObject(literalEnd)
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral20() As LiteralControl
        Dim ctl As New LiteralControl("")
        ctl.TemplateControl = Me
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral21() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlPhCustom() As PlaceHolder
        Dim ctl As New PlaceHolder()
        ' View state stays on here. Custom field controls added at run time must be added again on
        ' each request with the same IDs, no later than Load, for their posted values and view
        ' state to be restored.
        phCustom = ctl
        ctl.ID = "phCustom"
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral22() As LiteralControl
        Dim ctl As New LiteralControl("")
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlCustomFields() As HtmlGenericControl
        ' Skipping the div keeps phCustom at the same position relative to the other sections.
        Dim ctl As New HtmlGenericControl("div")
        CustomFields = ctl
        ctl.TemplateControl = Me
        CType(ctl, IAttributeAccessor).SetAttribute("", "")
        ctl.ID = "CustomFields"
        Dim literalBefore As LiteralControl = BuildLiteral21()
        Dim parser As IParserAccessor = ctl
        parser.AddParsedSubObject(literalBefore)
        Dim customHolder As PlaceHolder = BuildControlPhCustom()
        parser.AddParsedSubObject(customHolder)
        Dim literalAfter As LiteralControl = BuildLiteral22()
        parser.AddParsedSubObject(literalAfter)
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral23() As LiteralControl
        Dim ctl As New LiteralControl("")
        ctl.TemplateControl = Me
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlRt1() As Telerik.Web.UI.RadTimeView
        ' The time view and the calendar sit outside every div, so they render after the custom
        ' fields at the end of the content.
        Dim ctl As New Telerik.Web.UI.RadTimeView()
        rt1 = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "rt1"
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral24() As LiteralControl
        Dim ctl As New LiteralControl("")
        ctl.TemplateControl = Me
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlRc1() As Telerik.Web.UI.RadCalendar
        Dim ctl As New Telerik.Web.UI.RadCalendar()
        rc1 = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "rc1"
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral25() As LiteralControl
        Dim ctl As New LiteralControl("")
        ctl.TemplateControl = Me
        Return ctl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildContentTemplate(ByVal container As Control)
        ' Each Build call creates a new control and reassigns its field, so this method must run
        ' once per page instance.
        Dim literalTop As LiteralControl = Me.BuildLiteral01()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(literalTop)
        Dim errorDiv As HtmlGenericControl = BuildControlDivError()
        parser.AddParsedSubObject(errorDiv)
        Dim literalC1 As LiteralControl = BuildLiteral04()
        parser.AddParsedSubObject(literalC1)
        Dim c1Div As HtmlGenericControl = BuildControlDivC1()
        parser.AddParsedSubObject(c1Div)
        Dim literalC2 As LiteralControl = BuildLiteral16()
        parser.AddParsedSubObject(literalC2)
        Dim c2Div As HtmlGenericControl = BuildControlDivC2()
        parser.AddParsedSubObject(c2Div)
        Dim literalCustom As LiteralControl = BuildLiteral20()
        parser.AddParsedSubObject(literalCustom)
        Dim customDiv As HtmlGenericControl = BuildControlCustomFields()
        parser.AddParsedSubObject(customDiv)
        Dim literalTime As LiteralControl = BuildLiteral23()
        parser.AddParsedSubObject(literalTime)
        Dim timeView As Telerik.Web.UI.RadTimeView = BuildControlRt1()
        parser.AddParsedSubObject(timeView)
        Dim literalCalendar As LiteralControl = BuildLiteral24()
        parser.AddParsedSubObject(literalCalendar)
        Dim calendar As Telerik.Web.UI.RadCalendar = BuildControlRc1()
        parser.AddParsedSubObject(calendar)
        Dim literalBottom As LiteralControl = BuildLiteral25()
        parser.AddParsedSubObject(literalBottom)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildPageTree(ByVal page As loanitemedit_aspx)
        ' Master page and title are set before the content template is registered, so they are in
        ' place when the master page asks for its content.
        page.MasterPageFile = ""
        page.Title = ""
        page.EnableEventValidation = False
        ' InitializeCulture runs before any control is built, so culture-dependent parsing and
        ' formatting see the request's culture.
        Me.InitializeCulture()
        ' The content template is only registered here. BuildContentTemplate runs later, when the
        ' master page instantiates the template, and the control fields stay Nothing until then.
        Me.AddContentTemplate("", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.BuildContentTemplate)))
        Dim parser As IParserAccessor = page
        parser.AddParsedSubObject(New LiteralControl(""))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        ' The base call must come first, and the page tree must be built before the file
        ' dependencies are added.
        MyBase.FrameworkInitialize()
        Me.BuildPageTree(Me)
        ' fileDependencies was set by the constructor, which always runs before
        ' FrameworkInitialize for the same instance.
        Me.AddWrappedFileDependencies(fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1736788400
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' This only delegates. The override lets this type implement IHttpHandler.ProcessRequest
        ' directly.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
