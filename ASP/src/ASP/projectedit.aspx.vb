' Builds the server control tree for the project edit form and connects it to the ProjectEdit base
' class, which declares the control fields and the overseer lookup handler. FrameworkInitialize
' calls BuildControlTree, which registers BuildContentTemplate as the page's content template.
' When that template is instantiated, it calls each Build method in markup order, and each method
' stores its new control in the matching inherited field before returning it. The two date pickers
' share the rc1 calendar and the rt1 time view by ID string. File dependencies are computed once
' into shared fields and then reused by every instance.
Imports System.Web.UI
Imports Telerik.Web.UI
Imports GARRATO.GarroNex.BLL

Namespace ASP
    ''' <summary>
    ''' The runtime instantiates this page class for ~/projectedit.aspx. Because it inherits
    ''' ProjectEdit, the fields it assigns (ckActive, edName, cbOverseer and so on) and the
    ''' cbOverseer_ItemsRequested handler are declared in that base class.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class projectedit_aspx
        Inherits Global.ProjectEdit

        ''' <summary>
        ''' Set after the first instance fills s_fileDependencies, so later constructors skip that
        ''' work. The flag is shared across all instances of the page class.
        ''' </summary>
        Private Shared s_initialized As Boolean
        ''' <summary>
        ''' Shared dependency list, filled once in the constructor and passed to
        ''' AddWrappedFileDependencies in FrameworkInitialize. The constructor always runs before
        ''' FrameworkInitialize, so the list is already set when it is read.
        ''' </summary>
        Private Shared s_fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' Set on every instance, outside the shared check, because the virtual path belongs to
            ' each page object rather than to the shared state.
            Me.AppRelativeVirtualPath = "~/projectedit.aspx"
            If Not s_initialized Then
                ' Declaring dependencies(3) gives four slots, with indexes 0 through 3, which are
                ' all filled below.
                Dim dependencies(3) As String
                dependencies(0) = "~/projectedit.aspx"
                dependencies(1) = ""
                dependencies(2) = ""
                dependencies(3) = ""
                s_fileDependencies = GetWrappedFileDependencies(dependencies)
                s_initialized = True
            End If
            ' ScriptTimeout is measured in seconds, so this allows 30,000,000 seconds (roughly 347
            ' days) for the request. ASP.NET applies it only when debug compilation is off, and it
            ' is reassigned on every construction.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Holds a run of static markup between server controls. Setting TemplateControl ties the
        ''' literal to this page, as with the other literals below.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral1() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlCkActive() As WebControls.CheckBox
            Dim c As New WebControls.CheckBox()
            ' The field is assigned before any properties are set, so base-class code works with
            ' the same instance that goes into the tree. It stays Nothing until the content
            ' template is instantiated.
            ckActive = c
            c.TemplateControl = Me
            ' The page's style sheet theme skin is applied first, so the ID, Text and Width set
            ' afterwards override any values from the skin.
            c.ApplyStyleSheetSkin(Me)
            c.ID = "ckActive"
            c.Text = ""
            ' A width of 100.0R percent makes the control stretch to the width of its containing
            ' element; the same setting is used on most controls here.
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral2() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlLabel1() As WebControls.Label
            Dim c As New WebControls.Label()
            Label1 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "Label1"
            c.Text = ""
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral3() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlEdName() As WebControls.TextBox
            Dim c As New WebControls.TextBox()
            edName = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "edName"
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral4() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlLabel9() As WebControls.Label
            Dim c As New WebControls.Label()
            Label9 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "Label9"
            ' With view state disabled, any Text set from code is lost on postback and must be
            ' assigned again on each request that needs it.
            c.EnableViewState = False
            c.Text = ""
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlCbRegion() As RadComboBox
            Dim c As New RadComboBox()
            cbRegion = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "cbRegion"
            ' With view state disabled, the combo's items are not restored on postback, so they
            ' have to be bound again on every request that uses them.
            c.EnableViewState = False
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            ' While the user types, the combo highlights the first item whose text matches the
            ' typed prefix.
            c.MarkFirstMatch = True
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral5() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlLabel2() As WebControls.Label
            Dim c As New WebControls.Label()
            Label2 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "Label2"
            c.Text = ""
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral6() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlEdAccountNumber() As WebControls.TextBox
            Dim c As New WebControls.TextBox()
            edAccountNumber = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "edAccountNumber"
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral7() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlLabel3() As WebControls.Label
            Dim c As New WebControls.Label()
            Label3 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "Label3"
            c.Text = ""
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral8() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlCbOverseer() As RadComboBox
            Dim c As New RadComboBox()
            cbOverseer = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "cbOverseer"
            ' Load on demand means items are fetched by callback as the user types instead of
            ' being rendered with the page. Each request raises ItemsRequested, which is wired
            ' below.
            c.EnableLoadOnDemand = True
            ' Shows the more-results box so the user can ask the ItemsRequested handler for
            ' further pages of items.
            c.ShowMoreResultsBox = True
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            c.MarkFirstMatch = True
            ' Attaching the handler here means every load-on-demand request for cbOverseer reaches
            ' cbOverseer_ItemsRequested in ProjectEdit.
            AddHandler c.ItemsRequested, AddressOf cbOverseer_ItemsRequested
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral9() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlLabel4() As WebControls.Label
            Dim c As New WebControls.Label()
            Label4 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "Label4"
            c.Text = ""
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral10() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlDtDateStarted() As RadDateTimePicker
            Dim c As New RadDateTimePicker()
            dtDateStarted = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "dtDateStarted"
            ' The picker refers to the shared calendar and time view by ID string rather than by
            ' object. These strings must stay equal to the IDs set in BuildControlRc1 and
            ' BuildControlRt1, or the picker will not find them.
            c.SharedCalendarID = "rc1"
            c.SharedTimeViewID = "rt1"
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral11() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlLabel5() As WebControls.Label
            Dim c As New WebControls.Label()
            Label5 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "Label5"
            c.Text = ""
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral12() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlDtDateCompleted() As RadDateTimePicker
            Dim c As New RadDateTimePicker()
            dtDateCompleted = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "dtDateCompleted"
            ' Uses the same rc1 and rt1 as dtDateStarted, so both pickers share one calendar and
            ' one time view. Renaming either ID means changing both pickers.
            c.SharedCalendarID = "rc1"
            c.SharedTimeViewID = "rt1"
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral13() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlLabel6() As WebControls.Label
            Dim c As New WebControls.Label()
            Label6 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "Label6"
            c.Text = ""
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral14() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlEdNotes() As WebControls.TextBox
            Dim c As New WebControls.TextBox()
            edNotes = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "edNotes"
            c.Width = New WebControls.Unit(100.0R, WebControls.UnitType.Percentage)
            ' The posted value still fills Text on postback, because TextBox loads posted form
            ' data independently of view state. Text set from code and never posted is not kept.
            c.EnableViewState = False
            ' Rows = 20 together with MultiLine mode renders a textarea that is twenty lines tall.
            c.Rows = 20
            c.TextMode = WebControls.TextBoxMode.MultiLine
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral15() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral16() As LiteralControl
            Dim c As New LiteralControl("")
            Return c
        End Function

        ''' <summary>
        ''' The placeholder gets no children here, so anything it shows must be added to phCustom
        ''' from code at run time. It renders no markup of its own.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlPhCustom() As WebControls.PlaceHolder
            Dim c As New WebControls.PlaceHolder()
            phCustom = c
            c.ID = "phCustom"
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral17() As LiteralControl
            Dim c As New LiteralControl("")
            Return c
        End Function

        ''' <summary>
        ''' Builds the CustomFields container with three children in order: a literal, phCustom and
        ''' another literal. Controls added to phCustom therefore appear between those two runs of
        ''' markup.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlCustomFields() As HtmlControls.HtmlGenericControl
            Dim c As New HtmlControls.HtmlGenericControl("")
            CustomFields = c
            c.TemplateControl = Me
            CType(c, IAttributeAccessor).SetAttribute("", "")
            c.ID = "CustomFields"
            Dim literal16 As LiteralControl = BuildLiteral16()
            ' Children are added through IParserAccessor, the same route the template uses, so
            ' they land in c.Controls in the order they are added.
            Dim parser As IParserAccessor = c
            parser.AddParsedSubObject(literal16)
            Dim placeHolder As WebControls.PlaceHolder = BuildControlPhCustom()
            parser.AddParsedSubObject(placeHolder)
            Dim literal17 As LiteralControl = BuildLiteral17()
            parser.AddParsedSubObject(literal17)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral18() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        ''' <summary>
        ''' Builds the time view that both date pickers reach through their SharedTimeViewID of
        ''' "rt1".
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlRt1() As RadTimeView
            Dim c As New RadTimeView()
            rt1 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "rt1"
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral19() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        ''' <summary>
        ''' Builds the calendar that both date pickers reach through their SharedCalendarID of
        ''' "rc1".
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlRc1() As RadCalendar
            Dim c As New RadCalendar()
            rc1 = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me)
            c.ID = "rc1"
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral20() As LiteralControl
            Dim c As New LiteralControl("")
            c.TemplateControl = Me
            Return c
        End Function

        ''' <summary>
        ''' Fills the template container in markup order, alternating literals with controls. Each
        ''' Build call sets its inherited field as a side effect, so reordering these calls changes
        ''' the render order but not which fields get set.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildContentTemplate(ByVal container As Control)
            Dim literal1 As LiteralControl = BuildLiteral1()
            ' The container is cast to IParserAccessor so that each child is added as a parsed
            ' sub-object, just as it would be from markup.
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal1)
            Dim activeCheckBox As WebControls.CheckBox = BuildControlCkActive()
            parser.AddParsedSubObject(activeCheckBox)
            Dim literal2 As LiteralControl = BuildLiteral2()
            parser.AddParsedSubObject(literal2)
            Dim nameLabel As WebControls.Label = BuildControlLabel1()
            parser.AddParsedSubObject(nameLabel)
            Dim literal3 As LiteralControl = BuildLiteral3()
            parser.AddParsedSubObject(literal3)
            Dim nameTextBox As WebControls.TextBox = BuildControlEdName()
            parser.AddParsedSubObject(nameTextBox)
            Dim literal4 As LiteralControl = BuildLiteral4()
            parser.AddParsedSubObject(literal4)
            Dim regionLabel As WebControls.Label = BuildControlLabel9()
            parser.AddParsedSubObject(regionLabel)
            Dim regionComboBox As RadComboBox = BuildControlCbRegion()
            parser.AddParsedSubObject(regionComboBox)
            Dim literal5 As LiteralControl = BuildLiteral5()
            parser.AddParsedSubObject(literal5)
            Dim accountLabel As WebControls.Label = BuildControlLabel2()
            parser.AddParsedSubObject(accountLabel)
            Dim literal6 As LiteralControl = BuildLiteral6()
            parser.AddParsedSubObject(literal6)
            Dim accountTextBox As WebControls.TextBox = BuildControlEdAccountNumber()
            parser.AddParsedSubObject(accountTextBox)
            Dim literal7 As LiteralControl = BuildLiteral7()
            parser.AddParsedSubObject(literal7)
            Dim overseerLabel As WebControls.Label = BuildControlLabel3()
            parser.AddParsedSubObject(overseerLabel)
            Dim literal8 As LiteralControl = BuildLiteral8()
            parser.AddParsedSubObject(literal8)
            Dim overseerComboBox As RadComboBox = BuildControlCbOverseer()
            parser.AddParsedSubObject(overseerComboBox)
            Dim literal9 As LiteralControl = BuildLiteral9()
            parser.AddParsedSubObject(literal9)
            Dim startedLabel As WebControls.Label = BuildControlLabel4()
            parser.AddParsedSubObject(startedLabel)
            Dim literal10 As LiteralControl = BuildLiteral10()
            parser.AddParsedSubObject(literal10)
            Dim startedPicker As RadDateTimePicker = BuildControlDtDateStarted()
            parser.AddParsedSubObject(startedPicker)
            Dim literal11 As LiteralControl = BuildLiteral11()
            parser.AddParsedSubObject(literal11)
            Dim completedLabel As WebControls.Label = BuildControlLabel5()
            parser.AddParsedSubObject(completedLabel)
            Dim literal12 As LiteralControl = BuildLiteral12()
            parser.AddParsedSubObject(literal12)
            Dim completedPicker As RadDateTimePicker = BuildControlDtDateCompleted()
            parser.AddParsedSubObject(completedPicker)
            Dim literal13 As LiteralControl = BuildLiteral13()
            parser.AddParsedSubObject(literal13)
            Dim notesLabel As WebControls.Label = BuildControlLabel6()
            parser.AddParsedSubObject(notesLabel)
            Dim literal14 As LiteralControl = BuildLiteral14()
            parser.AddParsedSubObject(literal14)
            Dim notesTextBox As WebControls.TextBox = BuildControlEdNotes()
            parser.AddParsedSubObject(notesTextBox)
            Dim literal15 As LiteralControl = BuildLiteral15()
            parser.AddParsedSubObject(literal15)
            ' CustomFields comes after the notes box, and rt1 and rc1 come last. The pickers find
            ' rt1 and rc1 by ID, so the pickers can be built earlier than the controls they point
            ' to.
            Dim customFieldsControl As HtmlControls.HtmlGenericControl = BuildControlCustomFields()
            parser.AddParsedSubObject(customFieldsControl)
            Dim literal18 As LiteralControl = BuildLiteral18()
            parser.AddParsedSubObject(literal18)
            Dim timeView As RadTimeView = BuildControlRt1()
            parser.AddParsedSubObject(timeView)
            Dim literal19 As LiteralControl = BuildLiteral19()
            parser.AddParsedSubObject(literal19)
            Dim calendar As RadCalendar = BuildControlRc1()
            parser.AddParsedSubObject(calendar)
            Dim literal20 As LiteralControl = BuildLiteral20()
            parser.AddParsedSubObject(literal20)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal page As projectedit_aspx)
            ' Page-level settings are applied before the content template is registered.
            page.MasterPageFile = ""
            page.Title = ""
            ' With event validation off, posted values are not checked against what was rendered.
            ' This means a cbOverseer value that came from load-on-demand items, which never
            ' appeared in the page, is not rejected.
            page.EnableEventValidation = False
            ' Runs before the template is registered, so any culture an override sets is in effect
            ' when the controls are later built, for example for date formatting in the pickers.
            InitializeCulture()
            ' This only registers the builder; BuildContentTemplate runs later, when the content
            ' template is instantiated into its placeholder.
            AddContentTemplate("", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildContentTemplate)))
            Dim parser As IParserAccessor = page
            ' Adds a literal directly to the page, outside the content template.
            parser.AddParsedSubObject(New LiteralControl(""))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(s_fileDependencies)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1487646826
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
