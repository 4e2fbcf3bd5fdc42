' Builds the control tree for a schedule marker edit form. The form holds a source combo box, name
' and notes text boxes, start and stop date-time pickers, a color picker, a completed check box, a
' hidden link button and several labels. Each BuildControl function creates one control, stores it
' in the matching page field, applies the skin and sets its properties. BuildContent adds these
' controls to a content template in render order, with literal controls between them.
' FrameworkInitialize calls BuildTree, which sets page options, runs InitializeCulture and
' registers BuildContent, so the tree exists before later page stages read view state and posted
' values.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Infragistics.WebUI.WebSchedule
Imports Telerik.Web.UI

Namespace ASP
Partial Public Class schedulemarkeredit_aspx
        Inherits ScheduleMarkerEdit

        ''' <summary>
        ''' Sets the page's app-relative virtual path so that "~" and relative URLs resolve against
        ''' this page. Also sets the server script timeout, measured in seconds, to a very large
        ''' value for requests this page serves.
        ''' </summary>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/schedulemarkeredit.aspx"
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Literal controls carry the markup text that sits between the server controls.
        ''' BuildContent interleaves them with the controls so markup and controls render in
        ''' sequence, and each literal is tied to this page through TemplateControl.
        ''' </summary>
        Private Function BuildLiteral1() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        ''' <summary>
        ''' ApplyStyleSheetSkin runs before ID, Text and Width are set. Those explicit values
        ''' therefore override any matching skin properties from the page's style sheet theme, and
        ''' the same order is used in every control builder here.
        ''' </summary>
        Private Function BuildControlLabel3() As System.Web.UI.WebControls.Label
            Dim c As New System.Web.UI.WebControls.Label()
            Label3 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "Label3"
            c.Text = ""
            c.Width = New Unit(100.0R, UnitType.Percentage)
            Return c
        End Function

        Private Function BuildLiteral2() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        ''' <summary>
        ''' No items are added to the combo box here. MarkFirstMatch makes typed text autocomplete
        ''' to the first item whose text matches it.
        ''' </summary>
        Private Function BuildControlcbSource() As RadComboBox
            Dim c As New RadComboBox()
            cbSource = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "cbSource"
            c.Width = New Unit(100.0R, UnitType.Percentage)
            c.MarkFirstMatch = True
            Return c
        End Function

        Private Function BuildLiteral3() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        Private Function BuildControlLabel1() As System.Web.UI.WebControls.Label
            Dim c As New System.Web.UI.WebControls.Label()
            Label1 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "Label1"
            c.Text = ""
            c.Width = New Unit(100.0R, UnitType.Percentage)
            Return c
        End Function

        Private Function BuildLiteral4() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        ''' <summary>
        ''' edName is a single-line text box at full width. Unlike the notes box, it keeps view
        ''' state enabled.
        ''' </summary>
        Private Function BuildControledName() As System.Web.UI.WebControls.TextBox
            Dim c As New System.Web.UI.WebControls.TextBox()
            edName = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "edName"
            c.Width = New Unit(100.0R, UnitType.Percentage)
            Return c
        End Function

        Private Function BuildLiteral5() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        ''' <summary>
        ''' View state is off for Label4, so Text assigned in code is not carried across postbacks
        ''' and must be set again on each request that needs it. Label2 and Label5 follow the same
        ''' rule.
        ''' </summary>
        Private Function BuildControlLabel4() As System.Web.UI.WebControls.Label
            Dim c As New System.Web.UI.WebControls.Label()
            Label4 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "Label4"
            c.EnableViewState = False
            c.Text = ""
            c.Width = New Unit(100.0R, UnitType.Percentage)
            Return c
        End Function

        Private Function BuildLiteral6() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        ''' <summary>
        ''' dtStart owns no calendar or time view of its own. It points by ID at rc1 and rt1, which
        ''' BuildContent adds near the end. Renaming either of those controls means changing these
        ''' IDs here and in dtStop.
        ''' </summary>
        Private Function BuildControldtStart() As RadDateTimePicker
            Dim c As New RadDateTimePicker()
            dtStart = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "dtStart"
            c.SharedCalendarID = "rc1"
            c.SharedTimeViewID = "rt1"
            Return c
        End Function

        Private Function BuildLiteral7() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        Private Function BuildControlLabel2() As System.Web.UI.WebControls.Label
            Dim c As New System.Web.UI.WebControls.Label()
            Label2 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "Label2"
            c.EnableViewState = False
            c.Text = ""
            c.Width = New Unit(100.0R, UnitType.Percentage)
            Return c
        End Function

        Private Function BuildLiteral8() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        ''' <summary>
        ''' dtStop uses the same shared calendar and time view IDs as dtStart, so both pickers work
        ''' through one rc1 and one rt1 instance on the page.
        ''' </summary>
        Private Function BuildControldtStop() As RadDateTimePicker
            Dim c As New RadDateTimePicker()
            dtStop = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "dtStop"
            c.SharedCalendarID = "rc1"
            c.SharedTimeViewID = "rt1"
            Return c
        End Function

        Private Function BuildLiteral9() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        Private Function BuildControlLabel5() As System.Web.UI.WebControls.Label
            Dim c As New System.Web.UI.WebControls.Label()
            Label5 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "Label5"
            c.EnableViewState = False
            c.Text = ""
            c.Width = New Unit(100.0R, UnitType.Percentage)
            Return c
        End Function

        Private Function BuildLiteral10() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        ''' <summary>
        ''' The color picker gets only its page field, ID and skin here; no color is assigned in
        ''' this builder.
        ''' </summary>
        Private Function BuildControlcp() As GARRATO.CustomWebControls.AyColorPicker
            Dim c As New GARRATO.CustomWebControls.AyColorPicker()
            cp = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "cp"
            Return c
        End Function

        Private Function BuildLiteral11() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        ''' <summary>
        ''' With view state off, the check box's checked state between requests depends on the
        ''' posted form values rather than on view state.
        ''' </summary>
        Private Function BuildControlckCompleted() As System.Web.UI.WebControls.CheckBox
            Dim c As New System.Web.UI.WebControls.CheckBox()
            ckCompleted = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "ckCompleted"
            c.Text = ""
            c.Width = New Unit(100.0R, UnitType.Percentage)
            c.EnableViewState = False
            Return c
        End Function

        Private Function BuildLiteral12() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        ''' <summary>
        ''' Supplies the link button's visible text as a child literal, added through the parser
        ''' interface instead of through the Text property.
        ''' </summary>
        Private Function BuildLinkText() As LiteralControl
            Dim c As New LiteralControl("")
            Return c
        End Function

        ''' <summary>
        ''' The link button starts hidden, so it renders nothing and cannot raise Click unless
        ''' Visible is set to True before rendering on some request. Its Click event is wired here
        ''' to btnOpenFollowObject_Click, and its text comes from BuildLinkText.
        ''' </summary>
        Private Function BuildControlbtnOpenFollowObject() As System.Web.UI.WebControls.LinkButton
            Dim c As New System.Web.UI.WebControls.LinkButton()
            btnOpenFollowObject = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "btnOpenFollowObject"
            c.Visible = False
            Dim linkText As LiteralControl = BuildLinkText()
            Dim parser As IParserAccessor = c
            parser.AddParsedSubObject(linkText)
            AddHandler c.Click, AddressOf btnOpenFollowObject_Click
            Return c
        End Function

        Private Function BuildLiteral13() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        Private Function BuildControlLabel6() As System.Web.UI.WebControls.Label
            Dim c As New System.Web.UI.WebControls.Label()
            Label6 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "Label6"
            c.Text = ""
            c.Width = New Unit(100.0R, UnitType.Percentage)
            Return c
        End Function

        Private Function BuildLiteral14() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        ''' <summary>
        ''' edNotes renders as a ten-row multi-line text area. With view state off, its text on
        ''' postback still comes from the posted form value.
        ''' </summary>
        Private Function BuildControledNotes() As System.Web.UI.WebControls.TextBox
            Dim c As New System.Web.UI.WebControls.TextBox()
            edNotes = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "edNotes"
            c.Width = New Unit(100.0R, UnitType.Percentage)
            c.EnableViewState = False
            c.Rows = 10
            c.TextMode = TextBoxMode.MultiLine
            Return c
        End Function

        Private Function BuildLiteral15() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        ''' <summary>
        ''' rt1 and rc1 are the time view and calendar named by SharedTimeViewID and
        ''' SharedCalendarID in both date-time pickers. Their IDs must stay in step with those
        ''' properties.
        ''' </summary>
        Private Function BuildControlrt1() As RadTimeView
            Dim c As New RadTimeView()
            rt1 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "rt1"
            Return c
        End Function

        Private Function BuildLiteral16() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        Private Function BuildControlrc1() As RadCalendar
            Dim c As New RadCalendar()
            rc1 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "rc1"
            Return c
        End Function

        Private Function BuildLiteral17() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        ''' <summary>
        ''' Adds every literal and control in a fixed order, and that order sets render order inside
        ''' the container. Each Build call also assigns its page field as a side effect. Reordering
        ''' these calls moves the matching markup and controls on the rendered page.
        ''' </summary>
        Private Sub BuildContent(ByVal container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(BuildLiteral1())
            parser.AddParsedSubObject(BuildControlLabel3())
            parser.AddParsedSubObject(BuildLiteral2())
            parser.AddParsedSubObject(BuildControlcbSource())
            parser.AddParsedSubObject(BuildLiteral3())
            parser.AddParsedSubObject(BuildControlLabel1())
            parser.AddParsedSubObject(BuildLiteral4())
            parser.AddParsedSubObject(BuildControledName())
            parser.AddParsedSubObject(BuildLiteral5())
            parser.AddParsedSubObject(BuildControlLabel4())
            parser.AddParsedSubObject(BuildLiteral6())
            parser.AddParsedSubObject(BuildControldtStart())
            parser.AddParsedSubObject(BuildLiteral7())
            parser.AddParsedSubObject(BuildControlLabel2())
            parser.AddParsedSubObject(BuildLiteral8())
            parser.AddParsedSubObject(BuildControldtStop())
            parser.AddParsedSubObject(BuildLiteral9())
            parser.AddParsedSubObject(BuildControlLabel5())
            parser.AddParsedSubObject(BuildLiteral10())
            parser.AddParsedSubObject(BuildControlcp())
            parser.AddParsedSubObject(BuildLiteral11())
            parser.AddParsedSubObject(BuildControlckCompleted())
            parser.AddParsedSubObject(BuildLiteral12())
            parser.AddParsedSubObject(BuildControlbtnOpenFollowObject())
            parser.AddParsedSubObject(BuildLiteral13())
            parser.AddParsedSubObject(BuildControlLabel6())
            parser.AddParsedSubObject(BuildLiteral14())
            parser.AddParsedSubObject(BuildControledNotes())
            parser.AddParsedSubObject(BuildLiteral15())
            parser.AddParsedSubObject(BuildControlrt1())
            parser.AddParsedSubObject(BuildLiteral16())
            parser.AddParsedSubObject(BuildControlrc1())
            parser.AddParsedSubObject(BuildLiteral17())
        End Sub

        ''' <summary>
        ''' Sets the master page file, title and event validation before the content template is
        ''' registered. With event validation off, postback and callback arguments are not checked
        ''' against values the page rendered, so changes made in the browser, such as combo box
        ''' items added on the client, are not rejected.
        ''' </summary>
        Private Sub BuildTree(ByVal page As schedulemarkeredit_aspx)
            page.MasterPageFile = ""
            page.Title = ""
            page.EnableEventValidation = False
            ' Culture initialization runs here, before BuildContent is registered, so culture
            ' settings are in place before the template creates its controls.
            InitializeCulture()
            ' BuildContent does not run here. The template builder calls it when the content
            ' template is instantiated into its placeholder container.
            AddContentTemplate("", New CompiledTemplateBuilder(AddressOf BuildContent))
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(""))
        End Sub

        ''' <summary>
        ''' The base FrameworkInitialize runs first, then BuildTree builds the tree. Both happen
        ''' before Init, so the controls already exist when view state and posted data are loaded.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildTree(Me)
        End Sub

End Class
End Namespace
