' Builds the whole server control tree of the client service request edit page in code, then
' leaves request handling to the ClientServiceRequestEdit base class. FrameworkInitialize calls
' BuildControlTree, which adds the head, a header panel, the form and a footer panel to the page
' in render order. Each Build function creates one control, stores it in the matching named field,
' applies the style sheet skin before its own settings, and nests its children through
' IParserAccessor.AddParsedSubObject. The shared fields hold a file dependency list that the
' constructor builds once and that is attached to each instance after its tree is built. The
' menu's ItemClick event is wired to RadMenu1_ItemClick while the tree is built, so the handler is
' in place before postback events are raised.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
    Public Class clientservicerequestedit_aspx
        Inherits ClientServiceRequestEdit

        ''' <summary>
        ''' Shared by all instances of the page in the AppDomain; once it is True, later
        ''' constructors skip rebuilding the dependency list.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Holds the wrapped dependency list that the constructor produces and that
        ''' FrameworkInitialize passes to AddWrappedFileDependencies for each page instance.
        ''' </summary>
        Private Shared fileDependencies As Object

        ''' <summary>
        ''' Runs for every page instance; the guarded block fills the shared dependency list, while
        ''' the script timeout below is set on each construction.
        ''' </summary>
        Public Sub New()
            Me.AppRelativeVirtualPath = ""
            If Not initialized Then
                ' In VB, Dim x(1) gives an upper bound of 1, so the array holds exactly two
                ' entries, at index 0 and index 1.
                Dim dependencies(1) As String
                dependencies(0) = ""
                dependencies(1) = ""
                ' GetWrappedFileDependencies turns the path array into the object form kept in
                ' fileDependencies.
                fileDependencies = GetWrappedFileDependencies(dependencies)
                ' Set only after fileDependencies is assigned, so on this thread a later instance
                ' that sees True also finds the list in place.
                initialized = True
            End If
            ' ScriptTimeout is measured in seconds; this assignment sits outside the one-time
            ' block, so it is applied on every construction.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Each BuildLiteralN returns a LiteralControl whose text is written unchanged when
        ''' rendered; these literals carry the static markup between server controls, so their
        ''' position in the parent's child list fixes where that markup appears.
        ''' </summary>
        Private Function BuildLiteral1() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        Private Function BuildLiteral2() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        Private Function BuildLiteral3() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        ''' <summary>
        ''' Creates the page title element with one literal as its only child, and that literal
        ''' becomes the title content.
        ''' </summary>
        Private Function BuildTitle() As HtmlTitle
            Dim ctrl As New HtmlTitle()
            Dim literal3 As LiteralControl = BuildLiteral3()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(literal3)
            Return ctrl
        End Function

        ''' <summary>
        ''' Wraps the title in a server-side head element; adding it as a page child lets the page
        ''' find it as its Header, which themes need for adding style sheet links.
        ''' </summary>
        Private Function BuildHead() As HtmlHead
            Dim ctrl As New HtmlHead("")
            Dim title As HtmlTitle = BuildTitle()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(title)
            Return ctrl
        End Function

        Private Function BuildLiteral4() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        ''' <summary>
        ''' Creates the header panel and keeps a reference in pnlclhead so page code can fill or
        ''' hide it; the panel renders as a div placed before the form.
        ''' </summary>
        Private Function BuildPnlclhead() As Panel
            Dim ctrl As New Panel()
            pnlclhead = ctrl
            ' The skin is applied first so the explicit settings that follow override it; moving
            ' this call after the assignments would let skin values overwrite them, and every
            ' skinned control below follows the same order.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = ""
            Return ctrl
        End Function

        Private Function BuildLiteral5() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        Private Function BuildLiteral6() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        ''' <summary>
        ''' Script manager for the Telerik controls; BuildForm1 adds it to the form ahead of the
        ''' menu and combo box, since ASP.NET AJAX needs the script manager to come before controls
        ''' that register scripts with it.
        ''' </summary>
        Private Function BuildRsm() As RadScriptManager
            Dim ctrl As New RadScriptManager()
            rsm = ctrl
            ctrl.ID = ""
            Return ctrl
        End Function

        Private Function BuildLiteral7() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        ''' <summary>
        ''' Each menu item builder stores its item in a named field, applies the skin, sets one
        ''' custom attribute, and then sets Value, an image or text, and a tooltip; Value is the
        ''' string carried by whichever item is clicked.
        ''' </summary>
        Private Function BuildRadMenuItem8() As RadMenuItem
            Dim ctrl As New RadMenuItem()
            RadMenuItem8 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ' IAttributeAccessor.SetAttribute adds a name/value pair that renders as an extra
            ' attribute instead of setting a typed property.
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("", "")
            ctrl.ImageUrl = ""
            ctrl.Value = ""
            ctrl.ToolTip = ""
            Return ctrl
        End Function

        Private Function BuildRadMenuItem9() As RadMenuItem
            Dim ctrl As New RadMenuItem()
            RadMenuItem9 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("", "")
            ctrl.Value = ""
            ctrl.ImageUrl = ""
            ctrl.ToolTip = ""
            Return ctrl
        End Function

        ''' <summary>
        ''' Unlike the other six items, this one sets Text and no ImageUrl, so it is the only item
        ''' labelled by text rather than by an image.
        ''' </summary>
        Private Function BuildRadMenuItem5() As RadMenuItem
            Dim ctrl As New RadMenuItem()
            RadMenuItem5 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("", "")
            ctrl.Value = ""
            ctrl.Text = ""
            ctrl.ToolTip = ""
            Return ctrl
        End Function

        Private Function BuildRadMenuItem10() As RadMenuItem
            Dim ctrl As New RadMenuItem()
            RadMenuItem10 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("", "")
            ctrl.ImageUrl = ""
            ctrl.Value = ""
            ctrl.ToolTip = ""
            Return ctrl
        End Function

        Private Function BuildRadMenuItem1() As RadMenuItem
            Dim ctrl As New RadMenuItem()
            RadMenuItem1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("", "")
            ctrl.Value = ""
            ctrl.ImageUrl = ""
            ctrl.ToolTip = ""
            Return ctrl
        End Function

        Private Function BuildRadMenuItem2() As RadMenuItem
            Dim ctrl As New RadMenuItem()
            RadMenuItem2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("", "")
            ctrl.Value = ""
            ctrl.ImageUrl = ""
            ctrl.ToolTip = ""
            Return ctrl
        End Function

        Private Function BuildRadMenuItem3() As RadMenuItem
            Dim ctrl As New RadMenuItem()
            RadMenuItem3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("", "")
            ctrl.Value = ""
            ctrl.ImageUrl = ""
            ctrl.ToolTip = ""
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds the seven items in the order 8, 9, 5, 10, 1, 2, 3; the menu shows items in
        ''' collection order, so this sequence, not the numbers in the names, is the order on
        ''' screen.
        ''' </summary>
        Private Sub BuildRadMenu1Items(items As RadMenuItemCollection)
            Dim item8 As RadMenuItem = BuildRadMenuItem8()
            items.Add(item8)
            Dim item9 As RadMenuItem = BuildRadMenuItem9()
            items.Add(item9)
            Dim item5 As RadMenuItem = BuildRadMenuItem5()
            items.Add(item5)
            Dim item10 As RadMenuItem = BuildRadMenuItem10()
            items.Add(item10)
            Dim item1 As RadMenuItem = BuildRadMenuItem1()
            items.Add(item1)
            Dim item2 As RadMenuItem = BuildRadMenuItem2()
            items.Add(item2)
            Dim item3 As RadMenuItem = BuildRadMenuItem3()
            items.Add(item3)
        End Sub

        ''' <summary>
        ''' Builds the menu, fills its Items before returning, and attaches RadMenu1_ItemClick so a
        ''' click on any of the seven items is handled there.
        ''' </summary>
        Private Function BuildRadMenu1() As RadMenu
            Dim ctrl As New RadMenu()
            RadMenu1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = ""
            BuildRadMenu1Items(ctrl.Items)
            AddHandler ctrl.ItemClick, AddressOf RadMenu1_ItemClick
            Return ctrl
        End Function

        Private Function BuildLiteral8() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        Private Function BuildLiteral9() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        ''' <summary>
        ''' Error placeholder with view state turned off: controls added to it at run time are not
        ''' kept across postbacks, so error content must be added again on each request that shows
        ''' it.
        ''' </summary>
        Private Function BuildPhErrors() As PlaceHolder
            Dim ctrl As New PlaceHolder()
            phErrors = ctrl
            ctrl.ID = ""
            ctrl.EnableViewState = False
            Return ctrl
        End Function

        Private Function BuildLiteral10() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the error container as a generic HTML element that holds a literal, the error
        ''' placeholder and a second literal, in that order.
        ''' </summary>
        Private Function BuildDivError() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("")
            divError = ctrl
            ctrl.ID = ""
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("", "")
            ' Hidden by default; while Visible is False, neither this element nor phErrors inside
            ' it is rendered, so code that reports errors must set it to True.
            ctrl.Visible = False
            Dim literal9 As LiteralControl = BuildLiteral9()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(literal9)
            ' The placeholder sits between the two literals, so any error controls added to it
            ' appear inside the container's markup.
            Dim errors As PlaceHolder = BuildPhErrors()
            parser.AddParsedSubObject(errors)
            Dim literal10 As LiteralControl = BuildLiteral10()
            parser.AddParsedSubObject(literal10)
            Return ctrl
        End Function

        Private Function BuildLiteral11() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        ''' <summary>
        ''' lblClient, lblCreated and lblStatus share this shape: skinned, bold, and as wide as
        ''' their container.
        ''' </summary>
        Private Function BuildLblClient() As Label
            Dim ctrl As New Label()
            lblClient = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Font.Bold = True
            ctrl.ID = ""
            ' Unit(100.0, Percentage) renders as width:100%, so the control stretches to its
            ' container's width; the labels, text boxes and combo box below use the same width.
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.Text = ""
            Return ctrl
        End Function

        Private Function BuildLiteral12() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        Private Function BuildLblCreated() As Label
            Dim ctrl As New Label()
            lblCreated = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Font.Bold = True
            ctrl.ID = ""
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.Text = ""
            Return ctrl
        End Function

        Private Function BuildLiteral13() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        Private Function BuildLblStatus() As Label
            Dim ctrl As New Label()
            lblStatus = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Font.Bold = True
            ctrl.ID = ""
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.Text = ""
            Return ctrl
        End Function

        Private Function BuildLiteral14() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        ''' <summary>
        ''' PassThrough mode writes whatever Text is assigned straight into the response without
        ''' HTML encoding, so that text can carry markup that the browser renders.
        ''' </summary>
        Private Function BuildLitCSRInfoText() As Literal
            Dim ctrl As New Literal()
            litCSRInfoText = ctrl
            ctrl.ID = ""
            ctrl.Mode = LiteralMode.PassThrough
            Return ctrl
        End Function

        Private Function BuildLiteral15() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        ''' <summary>
        ''' Caption label; setting AssociatedControlID makes it render as an HTML label element tied
        ''' to an input, so clicking the caption focuses that input. Label1 and Label4 do the same,
        ''' while Label3 and Label6 leave it unset and render as plain spans.
        ''' </summary>
        Private Function BuildLabel2() As Label
            Dim ctrl As New Label()
            Label2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = ""
            ctrl.Text = ""
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.AssociatedControlID = ""
            Return ctrl
        End Function

        Private Function BuildLiteral16() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        ''' <summary>
        ''' Title input; MaxLength 255 renders as the maxlength attribute, so the browser stops
        ''' input after 255 characters. edRef and edRequestedBy use the same limit.
        ''' </summary>
        Private Function BuildEdTitle() As TextBox
            Dim ctrl As New TextBox()
            edTitle = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = ""
            ctrl.MaxLength = 255
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Return ctrl
        End Function

        Private Function BuildLiteral17() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        Private Function BuildLabel1() As Label
            Dim ctrl As New Label()
            Label1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = ""
            ctrl.Text = ""
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.AssociatedControlID = ""
            Return ctrl
        End Function

        Private Function BuildLiteral18() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        Private Function BuildEdRef() As TextBox
            Dim ctrl As New TextBox()
            edRef = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = ""
            ctrl.MaxLength = 255
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Return ctrl
        End Function

        Private Function BuildLiteral19() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        Private Function BuildLabel4() As Label
            Dim ctrl As New Label()
            Label4 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = ""
            ctrl.Text = ""
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.AssociatedControlID = ""
            Return ctrl
        End Function

        Private Function BuildLiteral20() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        Private Function BuildEdRequestedBy() As TextBox
            Dim ctrl As New TextBox()
            edRequestedBy = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = ""
            ctrl.MaxLength = 255
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Return ctrl
        End Function

        Private Function BuildLiteral21() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        Private Function BuildLabel3() As Label
            Dim ctrl As New Label()
            Label3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = ""
            ctrl.Text = ""
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Return ctrl
        End Function

        Private Function BuildLiteral22() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        ''' <summary>
        ''' Unit selector; no items are added here, so the list stays empty until page code fills
        ''' it.
        ''' </summary>
        Private Function BuildCbUnit() As RadComboBox
            Dim ctrl As New RadComboBox()
            cbUnit = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = ""
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Return ctrl
        End Function

        Private Function BuildLiteral23() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        Private Function BuildLabel6() As Label
            Dim ctrl As New Label()
            Label6 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = ""
            ctrl.Text = ""
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Return ctrl
        End Function

        Private Function BuildLiteral24() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        ''' <summary>
        ''' Multi-line details box that renders as a textarea ten rows high.
        ''' </summary>
        Private Function BuildEdDetails() As TextBox
            Dim ctrl As New TextBox()
            edDetails = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = ""
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' With view state off, text the user enters still comes back through the posted form
            ' data, but a value set by the server is not stored in view state between requests.
            ctrl.EnableViewState = False
            ctrl.Rows = 10
            ctrl.TextMode = TextBoxMode.MultiLine
            Return ctrl
        End Function

        Private Function BuildLiteral25() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        ''' <summary>
        ''' Priority choices; the list starts with no items here, so its options must come from page
        ''' code.
        ''' </summary>
        Private Function BuildRbPriorities() As RadioButtonList
            Dim ctrl As New RadioButtonList()
            rbPriorities = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = ""
            Return ctrl
        End Function

        Private Function BuildLiteral26() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the server form and adds its children in render order: the script manager, the
        ''' menu, the hidden error block, the three bold labels, the info literal, each caption
        ''' followed by its input, and finally the priority list, with static literals between them.
        ''' Every input control sits inside this form, so all their values post back with it.
        ''' </summary>
        Private Function BuildForm1() As HtmlForm
            Dim ctrl As New HtmlForm()
            form1 = ctrl
            ctrl.ID = ""
            Dim literal6 As LiteralControl = BuildLiteral6()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(literal6)
            Dim scriptManager As RadScriptManager = BuildRsm()
            parser.AddParsedSubObject(scriptManager)
            Dim literal7 As LiteralControl = BuildLiteral7()
            parser.AddParsedSubObject(literal7)
            Dim menu As RadMenu = BuildRadMenu1()
            parser.AddParsedSubObject(menu)
            Dim literal8 As LiteralControl = BuildLiteral8()
            parser.AddParsedSubObject(literal8)
            Dim errorDiv As HtmlGenericControl = BuildDivError()
            parser.AddParsedSubObject(errorDiv)
            Dim literal11 As LiteralControl = BuildLiteral11()
            parser.AddParsedSubObject(literal11)
            Dim clientLabel As Label = BuildLblClient()
            parser.AddParsedSubObject(clientLabel)
            Dim literal12 As LiteralControl = BuildLiteral12()
            parser.AddParsedSubObject(literal12)
            Dim createdLabel As Label = BuildLblCreated()
            parser.AddParsedSubObject(createdLabel)
            Dim literal13 As LiteralControl = BuildLiteral13()
            parser.AddParsedSubObject(literal13)
            Dim statusLabel As Label = BuildLblStatus()
            parser.AddParsedSubObject(statusLabel)
            Dim literal14 As LiteralControl = BuildLiteral14()
            parser.AddParsedSubObject(literal14)
            Dim infoText As Literal = BuildLitCSRInfoText()
            parser.AddParsedSubObject(infoText)
            Dim literal15 As LiteralControl = BuildLiteral15()
            parser.AddParsedSubObject(literal15)
            Dim titleLabel As Label = BuildLabel2()
            parser.AddParsedSubObject(titleLabel)
            Dim literal16 As LiteralControl = BuildLiteral16()
            parser.AddParsedSubObject(literal16)
            Dim titleBox As TextBox = BuildEdTitle()
            parser.AddParsedSubObject(titleBox)
            Dim literal17 As LiteralControl = BuildLiteral17()
            parser.AddParsedSubObject(literal17)
            Dim refLabel As Label = BuildLabel1()
            parser.AddParsedSubObject(refLabel)
            Dim literal18 As LiteralControl = BuildLiteral18()
            parser.AddParsedSubObject(literal18)
            Dim refBox As TextBox = BuildEdRef()
            parser.AddParsedSubObject(refBox)
            Dim literal19 As LiteralControl = BuildLiteral19()
            parser.AddParsedSubObject(literal19)
            Dim requestedByLabel As Label = BuildLabel4()
            parser.AddParsedSubObject(requestedByLabel)
            Dim literal20 As LiteralControl = BuildLiteral20()
            parser.AddParsedSubObject(literal20)
            Dim requestedByBox As TextBox = BuildEdRequestedBy()
            parser.AddParsedSubObject(requestedByBox)
            Dim literal21 As LiteralControl = BuildLiteral21()
            parser.AddParsedSubObject(literal21)
            Dim unitLabel As Label = BuildLabel3()
            parser.AddParsedSubObject(unitLabel)
            Dim literal22 As LiteralControl = BuildLiteral22()
            parser.AddParsedSubObject(literal22)
            Dim unitCombo As RadComboBox = BuildCbUnit()
            parser.AddParsedSubObject(unitCombo)
            Dim literal23 As LiteralControl = BuildLiteral23()
            parser.AddParsedSubObject(literal23)
            Dim detailsLabel As Label = BuildLabel6()
            parser.AddParsedSubObject(detailsLabel)
            Dim literal24 As LiteralControl = BuildLiteral24()
            parser.AddParsedSubObject(literal24)
            Dim detailsBox As TextBox = BuildEdDetails()
            parser.AddParsedSubObject(detailsBox)
            Dim literal25 As LiteralControl = BuildLiteral25()
            parser.AddParsedSubObject(literal25)
            Dim priorities As RadioButtonList = BuildRbPriorities()
            parser.AddParsedSubObject(priorities)
            Dim literal26 As LiteralControl = BuildLiteral26()
            parser.AddParsedSubObject(literal26)
            Return ctrl
        End Function

        Private Function BuildLiteral27() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        ''' <summary>
        ''' Footer panel stored in pnlclfoot; BuildControlTree adds it after the form, so it renders
        ''' below the form and outside it.
        ''' </summary>
        Private Function BuildPnlclfoot() As Panel
            Dim ctrl As New Panel()
            pnlclfoot = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = ""
            Return ctrl
        End Function

        Private Function BuildLiteral28() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds the page's top-level children in order: two literals, the head, the header panel,
        ''' the form and the footer panel, with literals between and after them.
        ''' </summary>
        Private Sub BuildControlTree(page As clientservicerequestedit_aspx)
            ' Turns off event validation, so posted event arguments and values are not checked
            ' against the ones registered during rendering.
            page.EnableEventValidation = False
            ' Called before any control is created, so culture settings chosen in
            ' InitializeCulture are already in place while the tree is built.
            InitializeCulture()
            Dim literal1 As LiteralControl = BuildLiteral1()
            ' The page accepts children through IParserAccessor in the same way as every container
            ' built above.
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(literal1)
            Dim literal2 As LiteralControl = BuildLiteral2()
            parser.AddParsedSubObject(literal2)
            Dim head As HtmlHead = BuildHead()
            parser.AddParsedSubObject(head)
            Dim literal4 As LiteralControl = BuildLiteral4()
            parser.AddParsedSubObject(literal4)
            Dim headPanel As Panel = BuildPnlclhead()
            parser.AddParsedSubObject(headPanel)
            Dim literal5 As LiteralControl = BuildLiteral5()
            parser.AddParsedSubObject(literal5)
            Dim form As HtmlForm = BuildForm1()
            parser.AddParsedSubObject(form)
            Dim literal27 As LiteralControl = BuildLiteral27()
            parser.AddParsedSubObject(literal27)
            Dim footPanel As Panel = BuildPnlclfoot()
            parser.AddParsedSubObject(footPanel)
            Dim literal28 As LiteralControl = BuildLiteral28()
            parser.AddParsedSubObject(literal28)
        End Sub

        ''' <summary>
        ''' The page framework calls this early in the request, before Init. The base call runs
        ''' first, then the tree is built so that every named field is set before later lifecycle
        ''' events use it, and then the shared dependencies are attached.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
        End Sub

        ''' <summary>
        ''' Returns a fixed value that the page framework uses as this page type's hash code, so
        ''' every instance reports the same number.
        ''' </summary>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1485716310
        End Function

        ''' <summary>
        ''' HTTP handler entry point; it only forwards to the base implementation, which runs the
        ''' page lifecycle, including FrameworkInitialize.
        ''' </summary>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
