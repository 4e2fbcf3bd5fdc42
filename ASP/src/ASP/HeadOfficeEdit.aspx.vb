Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    ''' <summary>
    ''' Page class for the head office edit form. It builds the whole control tree in code and
    ''' stores each control in a field declared by the base class HeadOfficeEdit. Fields filled
    ''' inside BuildContent stay Nothing until the master page instantiates that content template,
    ''' which is after FrameworkInitialize has returned. Every Build method carries
    ''' DebuggerNonUserCode, so the debugger steps over it when Just My Code is on.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class headofficeedit_aspx
        Inherits Global.HeadOfficeEdit
        Implements System.Web.IHttpHandler

        ''' <summary>
        ''' Shared across every instance in the application domain. The first constructor works out
        ''' the dependency list, and later requests reuse it.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Holds the wrapped form of the four paths gathered in the constructor.
        ''' FrameworkInitialize adds it to every response.
        ''' </summary>
        Private Shared fileDependencies As Object

        ''' <summary>
        ''' Sets the page's own virtual path. Once per application domain, it also builds the list
        ''' of files the page depends on.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Sub New()
            ' The base HeadOfficeEdit constructor runs before anything below it. Code in that
            ' constructor therefore sees AppRelativeVirtualPath not yet set, and sees the Shared
            ' dependency list in whatever state earlier instances left it.
            MyBase.New()
            ' This is set on every instance, not only the first, because it is an instance
            ' property. ResolveUrl and the page's other relative-path handling use it as their
            ' base.
            Me.AppRelativeVirtualPath = Global.A.M.A(100715)
            ' Page.IsReusable is False, so ASP.NET creates a fresh instance for each request and
            ' this constructor runs every time. The Shared flag keeps the dependency work to the
            ' first instance in the application domain, and later instances skip the whole block.
            If Not initialized Then
                ' The upper bound is 3, so the array has four slots, indexes 0 to 3.
                Dim dependencies(3) As String
                ' This is the same string index (100715) as AppRelativeVirtualPath above, so the
                ' page's own file is always the first dependency.
                dependencies(0) = Global.A.M.A(100715)
                ' Index 52694 is the same string that BuildTree assigns to MasterPageFile, so the
                ' master page file is tracked too.
                dependencies(1) = Global.A.M.A(52694)
                ' The indexes for slots 2 and 3 appear nowhere else in this class. The whole array
                ' goes to GetWrappedFileDependencies, so adding a dependency needs a larger upper
                ' bound as well as another assignment, or the new line throws
                ' IndexOutOfRangeException.
                dependencies(2) = Global.A.M.A(96967)
                dependencies(3) = Global.A.M.A(100758)
                ' initialized is set only after fileDependencies holds its value, so a later
                ' instance that sees True also finds the list filled in.
                fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' ScriptTimeout is measured in seconds. 30,000,000 / 86,400 ≈ 347 days, so in practice
            ' the timeout never ends this request. ASP.NET enforces ScriptTimeout only when debug
            ' compilation is off.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Resolved once, when the class is first used. If the helper type or the method is
        ''' missing, the value is Nothing and every SetTraceData call below does nothing.
        ''' </summary>
        Private Shared traceDataMethod As System.Reflection.MethodInfo = LoadTraceHelper(Global.A.M.A(25258))

        ''' <summary>
        ''' Each Build method creates one control, sets its properties, reports it through
        ''' SetTraceData and returns it. The caller attaches it with AddParsedSubObject, so the
        ''' order of the calls in a parent builder is the order in which the children render.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral1() As LiteralControl
            ' Index 23893 also supplies Literal3, Literal4, Literal16, Literal28, Literal30 and
            ' Literal60, and each of those records a span length of 6. Editing that text changes
            ' all seven literals at once.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(23893))
            ' TemplateControl is set only on controls that go straight into the content container.
            ' Nested controls leave it unset and take their parent's value through the
            ' Control.TemplateControl getter.
            ctrl.TemplateControl = Me
            ' traceData has five slots (upper bound 4). Slot 0 is the control and slot 1 is never
            ' set. Slots 2 and 3 are a start and a length. Slot 4 is True exactly for
            ' LiteralControl entries.
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' Neighbouring entries abut: 442 + 6 = 448, which is the start given in BuildDivError.
            traceData(2) = 442
            traceData(3) = 6
            traceData(4) = True
            ' SetTraceData runs before this method returns, so it runs before the caller attaches
            ' the control. The helper therefore always receives a control that has no parent yet,
            ' and the same holds in every builder below.
            Me.SetTraceData(traceData)
            ' The caller decides the parent. BuildContent hands this literal to the content
            ' container first, ahead of divError, so it is the first thing rendered inside the
            ' master page placeholder.
            Return ctrl
        End Function

        ''' <summary>
        ''' Returns the named public method of the helper type, or Nothing if either one can't be
        ''' found.
        ''' </summary>
        Private Shared Function LoadTraceHelper(ByVal methodName As String) As System.Reflection.MethodInfo
            ' With throwOnError False, Type.GetType returns Nothing instead of throwing when the
            ' type can't be loaded. The second False keeps the match case-sensitive.
            Dim helperType As Type = Type.GetType(Global.A.M.A(23479), False, False)
            ' LoadTraceHelper is called from the Shared field initializer. An exception escaping
            ' from here, such as the AmbiguousMatchException below, therefore surfaces as
            ' TypeInitializationException, and every later use of the class in the application
            ' domain fails the same way.
            If helperType IsNot Nothing Then
                ' GetMethod throws AmbiguousMatchException if the type has more than one public
                ' method with this name. It returns Nothing if there is none.
                Return helperType.GetMethod(methodName)
            End If
            ' Returning Nothing instead of throwing lets the page build and render with tracing
            ' off whenever the type cannot be loaded.
            Return Nothing
        End Function

        ''' <summary>
        ''' Forwards one control's trace entry to the helper, if the helper was found.
        ''' </summary>
        Private Sub SetTraceData(ByVal data As Object())
            ' Each builder still allocates and fills its five-slot array even when this check
            ' fails. Only the reflective call is skipped, so the cost of the absent helper is one
            ' array per control.
            If traceDataMethod IsNot Nothing Then
                ' A Nothing target means a Shared method is called. The array elements become its
                ' arguments in order, so the method must take exactly five parameters or Invoke
                ' throws TargetParameterCountException. An exception raised inside the helper
                ' reaches the caller wrapped in TargetInvocationException.
                traceDataMethod.Invoke(Nothing, data)
            End If
        End Sub

        ''' <summary>
        ''' Literal2 is the first child of divError. 515 + 10 = 525, which is where phErrors starts.
        ''' Its index 37583 is shared with Literal29, Literal32 and Literal33, and each of those
        ''' spans is also 10 long.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral2() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(37583))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 515
            traceData(3) = 10
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Placeholder inside divError that receives the error output.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPhErrors() As PlaceHolder
            ' PlaceHolder is not a naming container. Controls added here take their UniqueID
            ' prefix from the content's naming container, so their IDs must differ from every
            ' other ID in the content, including those in divC1 and divC2.
            Dim ctrl As PlaceHolder = New PlaceHolder()
            ' The builder assigns the base-class field before setting any property, as every
            ' builder here does. Each time the template is instantiated, the field is repointed at
            ' the new instance.
            phErrors = ctrl
            ' A duplicate ID is not caught here. ASP.NET reports it later, when the naming
            ' container looks controls up by ID.
            ctrl.ID = Global.A.M.A(45752)
            ' Turning view state off here also turns it off for everything later added under this
            ' placeholder. Content put here in code has to be added again on any request that
            ' should show it.
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 525 + 88 = 613, which is the start of BuildLiteral3, so the placeholder sits exactly
            ' between the two literals.
            traceData(2) = 525
            traceData(3) = 88
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Literal3 is the last child of divError. 613 + 6 = 619, which leaves 6 characters before
        ''' divError's span ends at 448 + 177 = 625.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral3() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(23893))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 613
            traceData(3) = 6
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Error box with the children Literal2, phErrors and Literal3, in that order.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildDivError() As HtmlGenericControl
            ' Tag index 45769 is also used for divC1, divC2 and CustomFields, so all four
            ' containers render the same element type.
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl(Global.A.M.A(45769))
            divError = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = Global.A.M.A(45776)
            ' On an HtmlGenericControl, SetAttribute stores the name and value in the Attributes
            ' collection. They are written verbatim on the opening tag, and no property of the
            ' control is involved.
            CType(ctrl, IAttributeAccessor).SetAttribute(Global.A.M.A(45793), Global.A.M.A(45804))
            ' Built hidden. While Visible is False, neither the div nor anything in phErrors is
            ' written to the output. The code that reports errors has to set divError.Visible to
            ' True.
            ctrl.Visible = False
            Dim child1 As LiteralControl = BuildLiteral2()
            ' AddParsedSubObject on an HtmlGenericControl adds the object to its Controls
            ' collection. The page parser makes the same call for child markup.
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As PlaceHolder = BuildPhErrors()
            parser.AddParsedSubObject(child2)
            Dim child3 As LiteralControl = BuildLiteral3()
            parser.AddParsedSubObject(child3)
            ' The container's entry is reported only after its children have been built. The
            ' helper therefore receives the entries for Literal2, phErrors and Literal3 before the
            ' one for divError, and every container below follows the same order.
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' A container's span covers its children. 448 + 177 = 625, which lies past the end of
            ' Literal3 (613 + 6 = 619) and is where BuildLiteral4 starts.
            traceData(2) = 448
            traceData(3) = 177
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Literal4 sits between divError and divC1 directly in the content. 625 + 6 = 631, which
        ''' is exactly where divC1's span begins.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral4() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(23893))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 625
            traceData(3) = 6
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Literal5 is the first child of divC1. It starts at 662, which is 31 past divC1's start
        ''' of 631. 662 + 41 = 703, where ckActive begins. Index 97467 is reused by Literal17, which
        ''' opens divC2 with the same length of 41.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral5() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(97467))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 662
            traceData(3) = 41
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Active flag at the head of divC1.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildCkActive() As CheckBox
            ' A CheckBox renders its own label element for Text, linked to the input through the
            ' client ID. This flag therefore needs no separate Label control, unlike the text
            ' boxes below.
            Dim ctrl As CheckBox = New CheckBox()
            ckActive = ctrl
            ' ApplyStyleSheetSkin runs before the explicit property sets, so the values set below
            ' override anything the style sheet theme supplies. Every builder below keeps this
            ' order. Moving the call after the assignments would let the skin win.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(97550)
            ctrl.Text = Global.A.M.A(97567)
            ' On a CheckBox, style properties such as Width go on the outer span that wraps the
            ' input and its text, not on the input box itself.
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' With view state off, property values changed in code are not carried across a
            ' postback. They fall back to what this builder sets. This applies to every control
            ' below that disables view state.
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 703 + 129 = 832, which is the start of Literal6.
            traceData(2) = 703
            traceData(3) = 129
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Index 97612 is shared by Literal6 through Literal14 and by Literal19, Literal21,
        ''' Literal22, Literal23 and Literal25. All fourteen spans are 57 long, so editing that text
        ''' changes every one of these separators together. 832 + 57 = 889, where Label2 starts.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral6() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 832
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Unlike Label7 and Label16 to Label21, this label has no AssociatedControlID. It
        ''' therefore renders as a span and is not tied to a text box.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel2() As Label
            Dim ctrl As Label = New Label()
            Label2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(53274)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(97727)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 889 + 136 = 1025, which is the start of edName. The caption and the box are adjacent
            ' entries with no literal between them.
            traceData(2) = 889
            traceData(3) = 136
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' The text the user enters comes back from the posted form on each postback, so this text
        ''' box does not need view state to keep it.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdName() As TextBox
            ' TextChanged compares the posted text with the Text the box holds when post data is
            ' loaded. With view state off, that is whatever was set during initialization, so the
            ' event can fire on postbacks where the user changed nothing.
            Dim ctrl As TextBox = New TextBox()
            edName = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ' TextMode is left at its default for name, account number, contact, e-mail and all
            ' five phones, so each renders as a single-line input.
            ctrl.ID = Global.A.M.A(97776)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1025
            traceData(3) = 91
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral7() As LiteralControl
            ' 1116 + 57 = 1173, which is the start of Label1. This literal separates the name pair
            ' from the account-number pair.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1116
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLabel1() As Label
            ' Like Label2, this caption has no AssociatedControlID. It renders as a span, so
            ' clicking it does not move focus to edAccountNumber.
            Dim ctrl As Label = New Label()
            Label1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(53349)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(97789)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1173
            traceData(3) = 145
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdAccountNumber() As TextBox
            ' No MaxLength is set, so the rendered input carries no length limit. 1318 + 121 =
            ' 1439, which is the start of Literal8.
            Dim ctrl As TextBox = New TextBox()
            edAccountNumber = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(97856)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1318
            traceData(3) = 121
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral8() As LiteralControl
            ' 1439 + 57 = 1496, which is where Label7 begins. Label7 is the first caption in divC1
            ' that is linked to its box.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1439
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Caption for edContact.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel7() As Label
            Dim ctrl As Label = New Label()
            Label7 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(97887)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(97900)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' Index 97947 is the same string BuildEdContact uses for its ID, so this label renders
            ' as a label element pointing at edContact. The two must stay equal: if
            ' AssociatedControlID names no control in the label's naming container, rendering
            ' throws.
            ctrl.AssociatedControlID = Global.A.M.A(97947)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 1496 + 167 = 1663, which is the start of edContact. The linked caption and its box
            ' are adjacent entries.
            traceData(2) = 1496
            traceData(3) = 167
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdContact() As TextBox
            ' Label7 and this box both sit in divC1, and HtmlGenericControl is not a naming
            ' container. The label's lookup by AssociatedControlID therefore searches the same
            ' scope that holds this box.
            Dim ctrl As TextBox = New TextBox()
            edContact = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(97947)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1663
            traceData(3) = 115
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral9() As LiteralControl
            ' 1778 + 57 = 1835, which is the start of Label16.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1778
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Caption for edEmail.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel16() As Label
            Dim ctrl As Label = New Label()
            Label16 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(97966)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(97981)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' Index 98024 matches edEmail's ID in BuildEdEmail. Change both together.
            ctrl.AssociatedControlID = Global.A.M.A(98024)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 1835 + 164 = 1999, which is the start of edEmail.
            traceData(2) = 1835
            traceData(3) = 164
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdEmail() As TextBox
            ' The input renders with the default single-line text mode. The builder adds no format
            ' rule of its own for the e-mail text. 1999 + 113 = 2112, which is where Literal10
            ' starts.
            Dim ctrl As TextBox = New TextBox()
            edEmail = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(98024)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1999
            traceData(3) = 113
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral10() As LiteralControl
            ' 2112 + 57 = 2169, which is the start of Label17, the first of five caption and
            ' phone-box pairs.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 2112
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Caption for edPhone1.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel17() As Label
            ' From here on, each phone caption spans 166 and each phone box 114. With the 57-long
            ' separator, each pair occupies 166 + 114 + 57 = 337 characters. For example, Label17
            ' starts at 2169 and Label18 at 2169 + 337 = 2506.
            Dim ctrl As Label = New Label()
            Label17 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(98039)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(98054)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' Index 98099 matches edPhone1's ID. Change both together.
            ctrl.AssociatedControlID = Global.A.M.A(98099)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 2169
            traceData(3) = 166
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdPhone1() As TextBox
            Dim ctrl As TextBox = New TextBox()
            edPhone1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(98099)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 2335 + 114 = 2449, which is the start of Literal11.
            traceData(2) = 2335
            traceData(3) = 114
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral11() As LiteralControl
            ' 2449 + 57 = 2506, which is where Label18 starts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 2449
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Caption for edPhone2.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel18() As Label
            Dim ctrl As Label = New Label()
            Label18 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(98116)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(98131)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' Index 98176 matches edPhone2's ID. Change both together.
            ctrl.AssociatedControlID = Global.A.M.A(98176)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 2506 + 166 = 2672, which is the start of edPhone2.
            traceData(2) = 2506
            traceData(3) = 166
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdPhone2() As TextBox
            Dim ctrl As TextBox = New TextBox()
            edPhone2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(98176)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 2672 + 114 = 2786, which is the start of Literal12.
            traceData(2) = 2672
            traceData(3) = 114
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral12() As LiteralControl
            ' 2786 + 57 = 2843, which is where Label19 starts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 2786
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Caption for edPhone3.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel19() As Label
            Dim ctrl As Label = New Label()
            Label19 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(98193)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(98208)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' Index 98253 matches edPhone3's ID. Change both together.
            ctrl.AssociatedControlID = Global.A.M.A(98253)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 2843 + 166 = 3009, which is the start of edPhone3.
            traceData(2) = 2843
            traceData(3) = 166
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdPhone3() As TextBox
            Dim ctrl As TextBox = New TextBox()
            edPhone3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(98253)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 3009 + 114 = 3123, which is the start of Literal13.
            traceData(2) = 3009
            traceData(3) = 114
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral13() As LiteralControl
            ' 3123 + 57 = 3180, which is where Label20 starts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3123
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Caption for edPhone4.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel20() As Label
            Dim ctrl As Label = New Label()
            Label20 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(98270)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(98285)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' Index 98330 matches edPhone4's ID. Change both together.
            ctrl.AssociatedControlID = Global.A.M.A(98330)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 3180 + 166 = 3346, which is the start of edPhone4.
            traceData(2) = 3180
            traceData(3) = 166
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdPhone4() As TextBox
            Dim ctrl As TextBox = New TextBox()
            edPhone4 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(98330)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 3346 + 114 = 3460, which is the start of Literal14.
            traceData(2) = 3346
            traceData(3) = 114
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral14() As LiteralControl
            ' 3460 + 57 = 3517, which is where Label21 starts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3460
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Caption for edPhone5.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel21() As Label
            Dim ctrl As Label = New Label()
            Label21 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(94229)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(98347)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' Index 98392 matches edPhone5's ID. Change both together.
            ctrl.AssociatedControlID = Global.A.M.A(98392)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 3517 + 166 = 3683, which is the start of edPhone5, the last phone box.
            traceData(2) = 3517
            traceData(3) = 166
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdPhone5() As TextBox
            Dim ctrl As TextBox = New TextBox()
            edPhone5 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(98392)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' edPhone5 is the last text box in divC1. 3683 + 114 = 3797, which is the start of
            ' Literal15.
            traceData(2) = 3683
            traceData(3) = 114
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral15() As LiteralControl
            ' Literal15 closes divC1. Index 98409 is shared with Literal27, which closes divC2,
            ' and both are 22 long. 3797 + 22 = 3819, which is 6 short of divC1's end at 3825.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(98409))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3797
            traceData(3) = 22
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' First block of fields. It holds ckActive, then label and text box pairs for name,
        ''' account number, contact, e-mail and the five phones, with a literal between each pair.
        ''' The call order here is the on-page order.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildDivC1() As HtmlGenericControl
            ' Only the div itself sets TemplateControl. None of its 30 children sets it, so each
            ' child takes the value through its parent once attached.
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl(Global.A.M.A(45769))
            divC1 = ctrl
            ctrl.TemplateControl = Me
            ' The three containers have distinct IDs: 45776 for the error box, 98454 here and
            ' 98871 for divC2. FindControl can therefore reach each one on its own.
            ctrl.ID = Global.A.M.A(98454)
            Dim child1 As LiteralControl = BuildLiteral5()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As CheckBox = BuildCkActive()
            parser.AddParsedSubObject(child2)
            Dim child3 As LiteralControl = BuildLiteral6()
            parser.AddParsedSubObject(child3)
            Dim child4 As Label = BuildLabel2()
            parser.AddParsedSubObject(child4)
            Dim child5 As TextBox = BuildEdName()
            parser.AddParsedSubObject(child5)
            Dim child6 As LiteralControl = BuildLiteral7()
            parser.AddParsedSubObject(child6)
            Dim child7 As Label = BuildLabel1()
            parser.AddParsedSubObject(child7)
            Dim child8 As TextBox = BuildEdAccountNumber()
            parser.AddParsedSubObject(child8)
            Dim child9 As LiteralControl = BuildLiteral8()
            parser.AddParsedSubObject(child9)
            Dim child10 As Label = BuildLabel7()
            parser.AddParsedSubObject(child10)
            Dim child11 As TextBox = BuildEdContact()
            parser.AddParsedSubObject(child11)
            Dim child12 As LiteralControl = BuildLiteral9()
            parser.AddParsedSubObject(child12)
            Dim child13 As Label = BuildLabel16()
            parser.AddParsedSubObject(child13)
            Dim child14 As TextBox = BuildEdEmail()
            parser.AddParsedSubObject(child14)
            Dim child15 As LiteralControl = BuildLiteral10()
            parser.AddParsedSubObject(child15)
            Dim child16 As Label = BuildLabel17()
            parser.AddParsedSubObject(child16)
            Dim child17 As TextBox = BuildEdPhone1()
            parser.AddParsedSubObject(child17)
            Dim child18 As LiteralControl = BuildLiteral11()
            parser.AddParsedSubObject(child18)
            Dim child19 As Label = BuildLabel18()
            parser.AddParsedSubObject(child19)
            Dim child20 As TextBox = BuildEdPhone2()
            parser.AddParsedSubObject(child20)
            Dim child21 As LiteralControl = BuildLiteral12()
            parser.AddParsedSubObject(child21)
            Dim child22 As Label = BuildLabel19()
            parser.AddParsedSubObject(child22)
            Dim child23 As TextBox = BuildEdPhone3()
            parser.AddParsedSubObject(child23)
            Dim child24 As LiteralControl = BuildLiteral13()
            parser.AddParsedSubObject(child24)
            Dim child25 As Label = BuildLabel20()
            parser.AddParsedSubObject(child25)
            Dim child26 As TextBox = BuildEdPhone4()
            parser.AddParsedSubObject(child26)
            Dim child27 As LiteralControl = BuildLiteral14()
            parser.AddParsedSubObject(child27)
            Dim child28 As Label = BuildLabel21()
            parser.AddParsedSubObject(child28)
            Dim child29 As TextBox = BuildEdPhone5()
            parser.AddParsedSubObject(child29)
            Dim child30 As LiteralControl = BuildLiteral15()
            parser.AddParsedSubObject(child30)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 631 + 3194 = 3825, which is where BuildLiteral16 starts, right after this div.
            traceData(2) = 631
            traceData(3) = 3194
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral16() As LiteralControl
            ' Literal16 sits between divC1 and divC2 in the content. 3825 + 6 = 3831, which is the
            ' start of divC2.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(23893))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3825
            traceData(3) = 6
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral17() As LiteralControl
            ' Literal17 opens divC2 with the same index and length (97467, 41) as Literal5 in
            ' divC1. 3862 + 41 = 3903, which is where Label3 starts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(97467))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3862
            traceData(3) = 41
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLabel3() As Label
            ' Label3 precedes cbRegion but has no AssociatedControlID, so it is not linked to the
            ' combo box. 3903 + 123 = 4026, which is the start of Literal18.
            Dim ctrl As Label = New Label()
            Label3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(55420)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(98465)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3903
            traceData(3) = 123
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral18() As LiteralControl
            ' Index 45723 is shared by Literal18, 20, 24, 26, 34, 43, 52, 55 and 57, and each is
            ' 14 long. 4026 + 14 = 4040, which is the start of cbRegion.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4026
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Region selector in divC2.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildCbRegion() As Telerik.Web.UI.RadComboBox
            ' RadComboBox already derives from Control and WebControl. The DirectCast calls here
            ' only select those members and change nothing at run time.
            Dim ctrl As Telerik.Web.UI.RadComboBox = New Telerik.Web.UI.RadComboBox()
            cbRegion = ctrl
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, Control).ID = Global.A.M.A(98488)
            ' Items loaded into the combo box in code are not kept in view state. They have to be
            ' loaded again on each request that renders the list or reads a selection from it. The
            ' same holds for cbClientGroup and cbContractID.
            DirectCast(ctrl, Control).EnableViewState = False
            DirectCast(ctrl, WebControl).Width = New Unit(100.0R, UnitType.Percentage)
            ' Highlights the first matching item as the user types.
            ctrl.MarkFirstMatch = True
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 4040 + 145 = 4185, which is the start of Literal19.
            traceData(2) = 4040
            traceData(3) = 145
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral19() As LiteralControl
            ' 4185 + 57 = 4242, which is where hlWebAddress starts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4185
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' View state stays on here, unlike the text boxes around it, so Text and NavigateUrl set
        ''' in code survive a postback.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildHlWebAddress() As HyperLink
            ' This builder sets no NavigateUrl and no Text. The link gets them only from a skin or
            ' from code that runs later in the request.
            Dim ctrl As HyperLink = New HyperLink()
            hlWebAddress = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(98505)
            ' Target index 12577 is shared with hlCountryCode and hlPCountryCode, so all three
            ' links open the same way.
            ctrl.Target = Global.A.M.A(12577)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 4242 + 93 = 4335, which is the start of Literal20.
            traceData(2) = 4242
            traceData(3) = 93
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral20() As LiteralControl
            ' 4335 + 14 = 4349, which is the start of edWebAddress. Only this short literal
            ' separates the link from the box.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4335
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdWebAddress() As TextBox
            ' The box and hlWebAddress are separate controls, and nothing in this class copies the
            ' typed address into the link. 4349 + 97 = 4446, which is the start of Literal21.
            Dim ctrl As TextBox = New TextBox()
            edWebAddress = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(98530)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4349
            traceData(3) = 97
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral21() As LiteralControl
            ' 4446 + 57 = 4503, which is where btnClientGroup starts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4446
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBtnClientGroup() As LinkButton
            ' Turning view state off does not stop Click from firing. The postback names the
            ' button by its UniqueID, and that stays the same because the tree is rebuilt
            ' identically on every request. 4503 + 131 = 4634, where cbClientGroup begins with no
            ' literal in between.
            Dim ctrl As LinkButton = New LinkButton()
            btnClientGroup = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(98555)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(98584)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4503
            traceData(3) = 131
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildCbClientGroup() As Telerik.Web.UI.RadComboBox
            ' cbClientGroup is configured like cbRegion: skin first, then ID, view state off, full
            ' width and MarkFirstMatch. 4634 + 175 = 4809, which is the start of Literal22.
            Dim ctrl As Telerik.Web.UI.RadComboBox = New Telerik.Web.UI.RadComboBox()
            cbClientGroup = ctrl
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, Control).ID = Global.A.M.A(98617)
            DirectCast(ctrl, Control).EnableViewState = False
            DirectCast(ctrl, WebControl).Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.MarkFirstMatch = True
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4634
            traceData(3) = 175
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral22() As LiteralControl
            ' 4809 + 57 = 4866, which is the start of btnContract.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4809
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBtnContract() As LinkButton
            ' This button mirrors btnClientGroup. 4866 + 125 = 4991, which is where cbContractID
            ' begins directly after it.
            Dim ctrl As LinkButton = New LinkButton()
            btnContract = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(98644)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(98667)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4866
            traceData(3) = 125
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildCbContractID() As Telerik.Web.UI.RadComboBox
            ' This builder adds no items, so the list starts empty on every request, as do
            ' cbRegion and cbClientGroup. 4991 + 174 = 5165, which is the start of Literal23.
            Dim ctrl As Telerik.Web.UI.RadComboBox = New Telerik.Web.UI.RadComboBox()
            cbContractID = ctrl
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, Control).ID = Global.A.M.A(98694)
            DirectCast(ctrl, Control).EnableViewState = False
            DirectCast(ctrl, WebControl).Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.MarkFirstMatch = True
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4991
            traceData(3) = 174
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral23() As LiteralControl
            ' 5165 + 57 = 5222, which is where Label4 starts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5165
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLabel4() As Label
            ' Label4 precedes dtContractExpires but has no AssociatedControlID. 5222 + 143 = 5365,
            ' which is the start of Literal24.
            Dim ctrl As Label = New Label()
            Label4 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(55492)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(98719)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5222
            traceData(3) = 143
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral24() As LiteralControl
            ' 5365 + 14 = 5379, which is the start of dtContractExpires.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5365
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Contract expiry picker. View state stays on, so its value and settings made in code
        ''' carry across postbacks.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildDtContractExpires() As Telerik.Web.UI.RadDateTimePicker
            ' The shared calendar and time view are named only by ID here. The picker does not
            ' hold references to rc1 or rt1, and those two are created later in BuildContent.
            Dim ctrl As Telerik.Web.UI.RadDateTimePicker = New Telerik.Web.UI.RadDateTimePicker()
            dtContractExpires = ctrl
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, Control).ID = Global.A.M.A(98782)
            ' Index 85923 is the ID BuildRc1 gives rc1, so the picker uses that shared calendar
            ' instead of building its own. SharedCalendarID is declared on RadDatePicker, which is
            ' why the cast is needed.
            DirectCast(ctrl, Telerik.Web.UI.RadDatePicker).SharedCalendarID = Global.A.M.A(85923)
            ' Index 85930 is the ID BuildRt1 gives rt1. rt1 and rc1 are built after this picker,
            ' at the end of BuildContent, so the link depends on the matching IDs and not on build
            ' order.
            ctrl.SharedTimeViewID = Global.A.M.A(85930)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 5379 + 153 = 5532, which is the start of Literal25.
            traceData(2) = 5379
            traceData(3) = 153
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral25() As LiteralControl
            ' 5532 + 57 = 5589, which is the start of ckUsesBanking.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5532
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildCkUsesBanking() As CheckBox
            ' Unlike ckActive, no Width is set, so this check box keeps its natural size. 5589 +
            ' 82 = 5671, which is the start of Literal26.
            Dim ctrl As CheckBox = New CheckBox()
            ckUsesBanking = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(98817)
            ctrl.Text = ""
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5589
            traceData(3) = 82
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral26() As LiteralControl
            ' 5671 + 14 = 5685, which is where hlUsesBanking starts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5671
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHlUsesBanking() As HyperLink
            ' Unlike hlWebAddress and the two country-code links, this link turns view state off
            ' and sets no Target or Width. Any URL assigned to it in code must therefore be
            ' assigned again on every request. 5685 + 83 = 5768.
            Dim ctrl As HyperLink = New HyperLink()
            hlUsesBanking = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(98844)
            ctrl.EnableViewState = False
            ctrl.Text = ""
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5685
            traceData(3) = 83
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral27() As LiteralControl
            ' Literal27 closes divC2. 5768 + 22 = 5790, which is 6 short of divC2's end at 5796,
            ' the same margin divC1 leaves.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(98409))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5768
            traceData(3) = 22
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Second block of fields: region, web address link and box, client group and contract
        ''' selectors each with a link button before it, contract expiry, and the banking check box
        ''' with its link.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildDivC2() As HtmlGenericControl
            ' divC2 has 23 children, and none of them sets TemplateControl. As with divC1, only
            ' the container sets it.
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl(Global.A.M.A(45769))
            divC2 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = Global.A.M.A(98871)
            Dim child1 As LiteralControl = BuildLiteral17()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As Label = BuildLabel3()
            parser.AddParsedSubObject(child2)
            Dim child3 As LiteralControl = BuildLiteral18()
            parser.AddParsedSubObject(child3)
            Dim child4 As Telerik.Web.UI.RadComboBox = BuildCbRegion()
            parser.AddParsedSubObject(child4)
            Dim child5 As LiteralControl = BuildLiteral19()
            parser.AddParsedSubObject(child5)
            Dim child6 As HyperLink = BuildHlWebAddress()
            parser.AddParsedSubObject(child6)
            Dim child7 As LiteralControl = BuildLiteral20()
            parser.AddParsedSubObject(child7)
            Dim child8 As TextBox = BuildEdWebAddress()
            parser.AddParsedSubObject(child8)
            Dim child9 As LiteralControl = BuildLiteral21()
            parser.AddParsedSubObject(child9)
            Dim child10 As LinkButton = BuildBtnClientGroup()
            parser.AddParsedSubObject(child10)
            Dim child11 As Telerik.Web.UI.RadComboBox = BuildCbClientGroup()
            parser.AddParsedSubObject(child11)
            Dim child12 As LiteralControl = BuildLiteral22()
            parser.AddParsedSubObject(child12)
            Dim child13 As LinkButton = BuildBtnContract()
            parser.AddParsedSubObject(child13)
            Dim child14 As Telerik.Web.UI.RadComboBox = BuildCbContractID()
            parser.AddParsedSubObject(child14)
            Dim child15 As LiteralControl = BuildLiteral23()
            parser.AddParsedSubObject(child15)
            Dim child16 As Label = BuildLabel4()
            parser.AddParsedSubObject(child16)
            Dim child17 As LiteralControl = BuildLiteral24()
            parser.AddParsedSubObject(child17)
            Dim child18 As Telerik.Web.UI.RadDateTimePicker = BuildDtContractExpires()
            parser.AddParsedSubObject(child18)
            Dim child19 As LiteralControl = BuildLiteral25()
            parser.AddParsedSubObject(child19)
            Dim child20 As CheckBox = BuildCkUsesBanking()
            parser.AddParsedSubObject(child20)
            Dim child21 As LiteralControl = BuildLiteral26()
            parser.AddParsedSubObject(child21)
            Dim child22 As HyperLink = BuildHlUsesBanking()
            parser.AddParsedSubObject(child22)
            Dim child23 As LiteralControl = BuildLiteral27()
            parser.AddParsedSubObject(child23)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 3831 + 1965 = 5796, which is the start of BuildLiteral28.
            traceData(2) = 3831
            traceData(3) = 1965
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral28() As LiteralControl
            ' 5796 + 6 = 5802, which is the start of CustomFields.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(23893))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5796
            traceData(3) = 6
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral29() As LiteralControl
            ' Literal29 opens CustomFields. 5863 + 10 = 5873, which is the start of phCustom.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(37583))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5863
            traceData(3) = 10
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Target for the custom field controls, inside CustomFields. View state stays on here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPhCustom() As PlaceHolder
            Dim ctrl As PlaceHolder = New PlaceHolder()
            phCustom = ctrl
            ' Controls added to this placeholder in code are not recreated on postback. They have
            ' to be added again on every request, with the same IDs and in the same order, before
            ' their posted values and view state can be read back.
            ctrl.ID = Global.A.M.A(96740)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 5873 + 64 = 5937, which is where Literal30 starts. Neither phCustom nor CustomFields
            ' is a naming container, so IDs of controls added here must be unique across the whole
            ' content.
            traceData(2) = 5873
            traceData(3) = 64
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral30() As LiteralControl
            ' Literal30 closes CustomFields. 5937 + 6 = 5943, which is 6 short of the end at 5949.
            ' divError, divC1 and divC2 each leave the same 6-character margin after their last
            ' child.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(23893))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5937
            traceData(3) = 6
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Wrapper div around phCustom. It sets the same attribute name as divError (45793) but
        ''' with value 61579.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildCustomFields() As HtmlGenericControl
            ' Visible is never set on this wrapper, so it renders even when phCustom holds
            ' nothing, unlike divError, which starts hidden.
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl(Global.A.M.A(45769))
            CustomFields = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute(Global.A.M.A(45793), Global.A.M.A(61579))
            ctrl.ID = Global.A.M.A(96757)
            Dim child1 As LiteralControl = BuildLiteral29()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As PlaceHolder = BuildPhCustom()
            parser.AddParsedSubObject(child2)
            Dim child3 As LiteralControl = BuildLiteral30()
            parser.AddParsedSubObject(child3)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5802
            traceData(3) = 147
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral31() As LiteralControl
            ' Literal31 is added directly to the content after CustomFields. It ends at 5949 + 56
            ' = 6005, while Literal32 starts at 6024, so no entry covers the 19 characters between
            ' them.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(98882))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5949
            traceData(3) = 56
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral32() As LiteralControl
            ' 6024 + 10 = 6034, which is the start of ts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(37583))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 6024
            traceData(3) = 10
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Tab 0 of the strip.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTabPostal() As Telerik.Web.UI.RadTab
            ' The tab entries start at 6151, 117 characters into the strip's span. Each tab's
            ' entry ends 18 characters before the next begins: 6151 + 167 = 6318, and tabPhysical
            ' starts at 6336. BuildTabs creates no control for those gaps.
            Dim ctrl As Telerik.Web.UI.RadTab = New Telerik.Web.UI.RadTab()
            tabPostal = ctrl
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            ' All four tabs set the attribute named by index 45145, each with its own value.
            CType(ctrl, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(98995))
            ' Text is declared on ControlItem, hence the cast.
            DirectCast(ctrl, Telerik.Web.UI.ControlItem).Text = Global.A.M.A(99014)
            ' Index 99085 is the ID BuildPvPostal gives pvPostal. Selecting this tab shows that
            ' page view, so the two strings must stay equal.
            ctrl.PageViewID = Global.A.M.A(99085)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 6151
            traceData(3) = 167
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Tab 1. PageViewID index 99200 matches the ID of pvPhysical.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTabPhysical() As Telerik.Web.UI.RadTab
            ' 6336 + 173 = 6509. tabNotes starts 18 characters later, at 6527.
            Dim ctrl As Telerik.Web.UI.RadTab = New Telerik.Web.UI.RadTab()
            tabPhysical = ctrl
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(99102))
            DirectCast(ctrl, Telerik.Web.UI.ControlItem).Text = Global.A.M.A(99125)
            ctrl.PageViewID = Global.A.M.A(99200)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 6336
            traceData(3) = 173
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Tab 2, selected at start. PageViewID index 99289 matches the ID of pvNotes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTabNotes() As Telerik.Web.UI.RadTab
            ' 6527 + 134 = 6661, which is 18 characters before tabContactNotes at 6679.
            Dim ctrl As Telerik.Web.UI.RadTab = New Telerik.Web.UI.RadTab()
            tabNotes = ctrl
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(99221))
            DirectCast(ctrl, Telerik.Web.UI.ControlItem).Text = Global.A.M.A(99238)
            ctrl.PageViewID = Global.A.M.A(99289)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 6527
            traceData(3) = 134
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Tab 3. PageViewID index 99392 matches the ID of pvContactNotes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTabContactNotes() As Telerik.Web.UI.RadTab
            ' tabContactNotes is the last tab. 6679 + 172 = 6851, while the strip's span runs on
            ' to 6034 + 870 = 6904.
            Dim ctrl As Telerik.Web.UI.RadTab = New Telerik.Web.UI.RadTab()
            tabContactNotes = ctrl
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(99304))
            DirectCast(ctrl, Telerik.Web.UI.ControlItem).Text = Global.A.M.A(99335)
            ctrl.PageViewID = Global.A.M.A(99392)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 6679
            traceData(3) = 172
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' The order in which tabs are added fixes their indexes: 0 postal, 1 physical, 2 notes, 3
        ''' contact notes. ts.SelectedIndex counts in this order.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildTabs(ByVal tabs As Telerik.Web.UI.RadTabCollection)
            ' The tabs go into the Tabs collection through Add rather than AddParsedSubObject.
            ' They never pass through the parser path the other builders use, and no literals are
            ' placed between them.
            Dim tab1 As Telerik.Web.UI.RadTab = BuildTabPostal()
            tabs.Add(tab1)
            Dim tab2 As Telerik.Web.UI.RadTab = BuildTabPhysical()
            tabs.Add(tab2)
            Dim tab3 As Telerik.Web.UI.RadTab = BuildTabNotes()
            tabs.Add(tab3)
            Dim tab4 As Telerik.Web.UI.RadTab = BuildTabContactNotes()
            tabs.Add(tab4)
        End Sub

        ''' <summary>
        ''' Tab strip placed directly above mp.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTs() As Telerik.Web.UI.RadTabStrip
            Dim ctrl As Telerik.Web.UI.RadTabStrip = New Telerik.Web.UI.RadTabStrip()
            ts = ctrl
            DirectCast(ctrl, Control).TemplateControl = Me
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, Control).ID = Global.A.M.A(99421)
            ' The index is zero-based, so 2 selects tabNotes. BuildMp sets the same index on mp so
            ' that the highlighted tab and the visible page agree. Change both together.
            ctrl.SelectedIndex = 2
            ' Index 99426 is the ID BuildMp gives mp.
            ctrl.MultiPageID = Global.A.M.A(99426)
            ' SelectedIndex was assigned while Tabs was still empty. The four tabs are added only
            ' here, afterwards.
            Me.BuildTabs(ctrl.Tabs)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 6034 + 870 = 6904, which is the start of Literal33.
            traceData(2) = 6034
            traceData(3) = 870
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral33() As LiteralControl
            ' 6904 + 10 = 6914, which is the start of mp. The strip and the multi page are
            ' separated only by this literal.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(37583))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 6904
            traceData(3) = 10
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral34() As LiteralControl
            ' Literal34 is the first child of mp. 6977 + 14 = 6991, which is the start of
            ' pvPostal. The literals between the page views belong to mp, not to any page view.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 6977
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral35() As LiteralControl
            ' Literal35 opens pvPostal. Index 99431 is also used by Literal44 and Literal53, which
            ' open pvPhysical and pvNotes, and all three are 57 long. 7041 + 57 = 7098, which is
            ' the start of Label5.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(99431))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7041
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLabel5() As Label
            Dim ctrl As Label = New Label()
            Label5 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(55558)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(99546)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 7098 + 152 = 7250, which is the start of edDeliveryAddress.
            traceData(2) = 7098
            traceData(3) = 152
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Multi-line delivery address on the postal page.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdDeliveryAddress() As TextBox
            Dim ctrl As TextBox = New TextBox()
            edDeliveryAddress = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(99611)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            ' MultiLine renders a textarea and Rows sets its height in lines.
            ' BuildEdPDeliveryAddress sets the same two properties in the other order with the
            ' same result.
            ctrl.TextMode = TextBoxMode.MultiLine
            ctrl.Rows = 4
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 7250 + 161 = 7411, which is the start of Literal36.
            traceData(2) = 7250
            traceData(3) = 161
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral36() As LiteralControl
            ' Index 99646 separates every caption and box pair on both address pages (Literal36 to
            ' Literal40 and Literal45 to Literal49), and each span is 81 long. 7411 + 81 = 7492,
            ' which is the start of Label6.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7411
            traceData(3) = 81
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLabel6() As Label
            Dim ctrl As Label = New Label()
            Label6 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(72290)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(99810)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 7492 + 141 = 7633, which is the start of edCity.
            traceData(2) = 7492
            traceData(3) = 141
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdCity() As TextBox
            Dim ctrl As TextBox = New TextBox()
            edCity = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(99853)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 7633 + 91 = 7724, which is the start of Literal37.
            traceData(2) = 7633
            traceData(3) = 91
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral37() As LiteralControl
            ' 7724 + 81 = 7805, which is where Label8 starts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7724
            traceData(3) = 81
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLabel8() As Label
            Dim ctrl As Label = New Label()
            Label8 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(99866)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(99879)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 7805 + 146 = 7951, which is the start of edStateProv.
            traceData(2) = 7805
            traceData(3) = 146
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdStateProv() As TextBox
            Dim ctrl As TextBox = New TextBox()
            edStateProv = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(99932)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 7951 + 125 = 8076, which is the start of Literal38.
            traceData(2) = 7951
            traceData(3) = 125
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral38() As LiteralControl
            ' 8076 + 81 = 8157, which is where Label9 starts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 8076
            traceData(3) = 81
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLabel9() As Label
            Dim ctrl As Label = New Label()
            Label9 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(99955)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(99968)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 8157 + 143 = 8300, which is the start of edPostal.
            traceData(2) = 8157
            traceData(3) = 143
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdPostal() As TextBox
            Dim ctrl As TextBox = New TextBox()
            edPostal = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100015)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 8300 + 93 = 8393, which is the start of Literal39.
            traceData(2) = 8300
            traceData(3) = 93
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral39() As LiteralControl
            ' 8393 + 81 = 8474, which is where Label10 starts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 8393
            traceData(3) = 81
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLabel10() As Label
            Dim ctrl As Label = New Label()
            Label10 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100032)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(100047)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 8474 + 145 = 8619, which is the start of edCountry.
            traceData(2) = 8474
            traceData(3) = 145
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdCountry() As TextBox
            ' This box is separate from edCountryCode, and nothing in this class keeps the two
            ' consistent. 8619 + 123 = 8742, which is the start of Literal40.
            Dim ctrl As TextBox = New TextBox()
            edCountry = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100096)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 8619
            traceData(3) = 123
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral40() As LiteralControl
            ' 8742 + 81 = 8823, which is the start of hlCountryCode.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 8742
            traceData(3) = 81
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Link next to the postal country code box.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildHlCountryCode() As HyperLink
            Dim ctrl As HyperLink = New HyperLink()
            hlCountryCode = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100115)
            ctrl.Target = Global.A.M.A(12577)
            ' NavigateUrl is fixed here and comes from the same index (100142) as hlPCountryCode.
            ' View state stays on, so a URL set in code survives a postback.
            ctrl.NavigateUrl = Global.A.M.A(100142)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 8823 + 242 = 9065, which is the start of Literal41.
            traceData(2) = 8823
            traceData(3) = 242
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral41() As LiteralControl
            ' Index 49081 is also used by Literal50, which sits in the same place in pvPhysical
            ' between the link and the code box. Both are 22 long. 9065 + 22 = 9087, which is the
            ' start of edCountryCode.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(49081))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 9065
            traceData(3) = 22
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Country code for the postal address.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdCountryCode() As TextBox
            Dim ctrl As TextBox = New TextBox()
            edCountryCode = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100316)
            ' MaxLength is only rendered as the input's maxlength attribute. The server reads
            ' whatever is posted, so a value longer than 2 characters can still arrive. The same
            ' holds for edPCountryCode.
            ctrl.MaxLength = 2
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 9087 + 134 = 9221, which is the start of Literal42.
            traceData(2) = 9087
            traceData(3) = 134
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral42() As LiteralControl
            ' Literal42 closes pvPostal. Index 91699 also closes pvPhysical (Literal51) and
            ' pvNotes (Literal54), and each is 38 long. 9221 + 38 = 9259, which is 22 short of
            ' pvPostal's end at 9281.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(91699))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 9221
            traceData(3) = 38
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Postal address page: delivery address, city, state or province, postal code, country,
        ''' then the country code link and box. Its captions use the same string indexes as
        ''' pvPhysical (99546, 99810, 99879, 99968, 100047), so both pages show identical labels.
        ''' Keep the two builders in step when adding a field.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPvPostal() As Telerik.Web.UI.RadPageView
            Dim ctrl As Telerik.Web.UI.RadPageView = New Telerik.Web.UI.RadPageView()
            ' VB identifiers are case-insensitive, so pvpostal here is the same field as pvPostal.
            ' The same holds for pvphysical, pvnotes and pvcontactnotes below.
            pvpostal = ctrl
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, Control).ID = Global.A.M.A(99085)
            Dim child1 As LiteralControl = BuildLiteral35()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As Label = BuildLabel5()
            parser.AddParsedSubObject(child2)
            Dim child3 As TextBox = BuildEdDeliveryAddress()
            parser.AddParsedSubObject(child3)
            Dim child4 As LiteralControl = BuildLiteral36()
            parser.AddParsedSubObject(child4)
            Dim child5 As Label = BuildLabel6()
            parser.AddParsedSubObject(child5)
            Dim child6 As TextBox = BuildEdCity()
            parser.AddParsedSubObject(child6)
            Dim child7 As LiteralControl = BuildLiteral37()
            parser.AddParsedSubObject(child7)
            Dim child8 As Label = BuildLabel8()
            parser.AddParsedSubObject(child8)
            Dim child9 As TextBox = BuildEdStateProv()
            parser.AddParsedSubObject(child9)
            Dim child10 As LiteralControl = BuildLiteral38()
            parser.AddParsedSubObject(child10)
            Dim child11 As Label = BuildLabel9()
            parser.AddParsedSubObject(child11)
            Dim child12 As TextBox = BuildEdPostal()
            parser.AddParsedSubObject(child12)
            Dim child13 As LiteralControl = BuildLiteral39()
            parser.AddParsedSubObject(child13)
            Dim child14 As Label = BuildLabel10()
            parser.AddParsedSubObject(child14)
            Dim child15 As TextBox = BuildEdCountry()
            parser.AddParsedSubObject(child15)
            Dim child16 As LiteralControl = BuildLiteral40()
            parser.AddParsedSubObject(child16)
            Dim child17 As HyperLink = BuildHlCountryCode()
            parser.AddParsedSubObject(child17)
            Dim child18 As LiteralControl = BuildLiteral41()
            parser.AddParsedSubObject(child18)
            Dim child19 As TextBox = BuildEdCountryCode()
            parser.AddParsedSubObject(child19)
            Dim child20 As LiteralControl = BuildLiteral42()
            parser.AddParsedSubObject(child20)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 6991 + 2290 = 9281, which is the start of BuildLiteral43, the literal between this
            ' page and pvPhysical.
            traceData(2) = 6991
            traceData(3) = 2290
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral43() As LiteralControl
            ' Literal43 is a child of mp between the first two page views. 9281 + 14 = 9295, which
            ' is the start of pvPhysical.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 9281
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral44() As LiteralControl
            ' Literal44 opens pvPhysical. 9347 + 57 = 9404, which is the start of Label11.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(99431))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 9347
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLabel11() As Label
            Dim ctrl As Label = New Label()
            Label11 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100343)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(99546)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 9404 + 153 = 9557, which is the start of edPDeliveryAddress.
            traceData(2) = 9404
            traceData(3) = 153
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdPDeliveryAddress() As TextBox
            Dim ctrl As TextBox = New TextBox()
            edPDeliveryAddress = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100358)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            ctrl.Rows = 4
            ctrl.TextMode = TextBoxMode.MultiLine
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 9557 + 162 = 9719, which is the start of Literal45.
            traceData(2) = 9557
            traceData(3) = 162
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral45() As LiteralControl
            ' 9719 + 81 = 9800, which is where Label12 starts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 9719
            traceData(3) = 81
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLabel12() As Label
            Dim ctrl As Label = New Label()
            Label12 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100395)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(99810)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 9800 + 142 = 9942, which is the start of edPCity.
            traceData(2) = 9800
            traceData(3) = 142
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdPCity() As TextBox
            Dim ctrl As TextBox = New TextBox()
            edPCity = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100410)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 9942 + 92 = 10034, which is the start of Literal46.
            traceData(2) = 9942
            traceData(3) = 92
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral46() As LiteralControl
            ' 10034 + 81 = 10115, which is where Label13 starts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 10034
            traceData(3) = 81
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLabel13() As Label
            Dim ctrl As Label = New Label()
            Label13 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100425)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(99879)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 10115 + 147 = 10262, which is the start of edPStateProv.
            traceData(2) = 10115
            traceData(3) = 147
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdPStateProv() As TextBox
            Dim ctrl As TextBox = New TextBox()
            edPStateProv = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100440)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 10262 + 126 = 10388, which is the start of Literal47.
            traceData(2) = 10262
            traceData(3) = 126
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral47() As LiteralControl
            ' 10388 + 81 = 10469, which is where Label14 starts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 10388
            traceData(3) = 81
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLabel14() As Label
            Dim ctrl As Label = New Label()
            Label14 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100465)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(99968)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 10469 + 144 = 10613, which is the start of edPPostal.
            traceData(2) = 10469
            traceData(3) = 144
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdPPostal() As TextBox
            Dim ctrl As TextBox = New TextBox()
            edPPostal = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100480)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 10613 + 123 = 10736, which is the start of Literal48.
            traceData(2) = 10613
            traceData(3) = 123
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral48() As LiteralControl
            ' 10736 + 81 = 10817, which is where Label15 starts.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 10736
            traceData(3) = 81
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLabel15() As Label
            Dim ctrl As Label = New Label()
            Label15 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100499)
            ctrl.EnableViewState = False
            ctrl.Text = Global.A.M.A(100047)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 10817 + 145 = 10962, which is the start of edPCountry.
            traceData(2) = 10817
            traceData(3) = 145
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdPCountry() As TextBox
            Dim ctrl As TextBox = New TextBox()
            edPCountry = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100514)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 10962 + 124 = 11086, which is the start of Literal49.
            traceData(2) = 10962
            traceData(3) = 124
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral49() As LiteralControl
            ' 11086 + 81 = 11167, which is the start of hlPCountryCode.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11086
            traceData(3) = 81
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHlPCountryCode() As HyperLink
            ' Target and NavigateUrl come from the same indexes as hlCountryCode, so both links go
            ' to the same address in the same way. Only the ID differs. 11167 + 243 = 11410, which
            ' is the start of Literal50.
            Dim ctrl As HyperLink = New HyperLink()
            hlPCountryCode = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100535)
            ctrl.Target = Global.A.M.A(12577)
            ctrl.NavigateUrl = Global.A.M.A(100142)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11167
            traceData(3) = 243
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral50() As LiteralControl
            ' 11410 + 22 = 11432, which is the start of edPCountryCode.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(49081))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11410
            traceData(3) = 22
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdPCountryCode() As TextBox
            Dim ctrl As TextBox = New TextBox()
            edPCountryCode = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100564)
            ctrl.MaxLength = 2
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 11432 + 135 = 11567, which is the start of Literal51.
            traceData(2) = 11432
            traceData(3) = 135
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral51() As LiteralControl
            ' Literal51 closes pvPhysical. 11567 + 38 = 11605, which is 22 short of the page's end
            ' at 11627, the same margin pvPostal leaves.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(91699))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11567
            traceData(3) = 38
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Physical address page. It has the same layout as pvPostal, using the edP… text boxes and
        ''' hlPCountryCode.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPvPhysical() As Telerik.Web.UI.RadPageView
            ' BuildMp calls this builder second, so pvPhysical is the second page view in mp, in
            ' line with tabPhysical at tab index 1.
            Dim ctrl As Telerik.Web.UI.RadPageView = New Telerik.Web.UI.RadPageView()
            pvphysical = ctrl
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, Control).ID = Global.A.M.A(99200)
            Dim child1 As LiteralControl = BuildLiteral44()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As Label = BuildLabel11()
            parser.AddParsedSubObject(child2)
            Dim child3 As TextBox = BuildEdPDeliveryAddress()
            parser.AddParsedSubObject(child3)
            Dim child4 As LiteralControl = BuildLiteral45()
            parser.AddParsedSubObject(child4)
            Dim child5 As Label = BuildLabel12()
            parser.AddParsedSubObject(child5)
            Dim child6 As TextBox = BuildEdPCity()
            parser.AddParsedSubObject(child6)
            Dim child7 As LiteralControl = BuildLiteral46()
            parser.AddParsedSubObject(child7)
            Dim child8 As Label = BuildLabel13()
            parser.AddParsedSubObject(child8)
            Dim child9 As TextBox = BuildEdPStateProv()
            parser.AddParsedSubObject(child9)
            Dim child10 As LiteralControl = BuildLiteral47()
            parser.AddParsedSubObject(child10)
            Dim child11 As Label = BuildLabel14()
            parser.AddParsedSubObject(child11)
            Dim child12 As TextBox = BuildEdPPostal()
            parser.AddParsedSubObject(child12)
            Dim child13 As LiteralControl = BuildLiteral48()
            parser.AddParsedSubObject(child13)
            Dim child14 As Label = BuildLabel15()
            parser.AddParsedSubObject(child14)
            Dim child15 As TextBox = BuildEdPCountry()
            parser.AddParsedSubObject(child15)
            Dim child16 As LiteralControl = BuildLiteral49()
            parser.AddParsedSubObject(child16)
            Dim child17 As HyperLink = BuildHlPCountryCode()
            parser.AddParsedSubObject(child17)
            Dim child18 As LiteralControl = BuildLiteral50()
            parser.AddParsedSubObject(child18)
            Dim child19 As TextBox = BuildEdPCountryCode()
            parser.AddParsedSubObject(child19)
            Dim child20 As LiteralControl = BuildLiteral51()
            parser.AddParsedSubObject(child20)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 9295 + 2332 = 11627, which is the start of BuildLiteral52.
            traceData(2) = 9295
            traceData(3) = 2332
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral52() As LiteralControl
            ' Literal52 is a child of mp. 11627 + 14 = 11641, which is the start of pvNotes.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11627
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral53() As LiteralControl
            ' Literal53 opens pvNotes. 11690 + 57 = 11747, which is the start of edNotes.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(99431))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11690
            traceData(3) = 57
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdNotes() As TextBox
            ' With Rows at 20, this text area is five times the height of the 4-row address boxes.
            ' 11747 + 148 = 11895, which is the start of Literal54.
            Dim ctrl As TextBox = New TextBox()
            edNotes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100593)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            ctrl.Rows = 20
            ctrl.TextMode = TextBoxMode.MultiLine
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11747
            traceData(3) = 148
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral54() As LiteralControl
            ' Literal54 closes pvNotes. 11895 + 38 = 11933, which is 22 short of the page's end at
            ' 11955.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(91699))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11895
            traceData(3) = 38
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Notes page. It is the one shown at start, because both ts and mp select index 2.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPvNotes() As Telerik.Web.UI.RadPageView
            ' pvNotes holds only the notes box between two literals. It has no caption control.
            Dim ctrl As Telerik.Web.UI.RadPageView = New Telerik.Web.UI.RadPageView()
            pvnotes = ctrl
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, Control).ID = Global.A.M.A(99289)
            Dim child1 As LiteralControl = BuildLiteral53()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As TextBox = BuildEdNotes()
            parser.AddParsedSubObject(child2)
            Dim child3 As LiteralControl = BuildLiteral54()
            parser.AddParsedSubObject(child3)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 11641 + 314 = 11955, which is the start of BuildLiteral55.
            traceData(2) = 11641
            traceData(3) = 314
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral55() As LiteralControl
            ' 11955 + 14 = 11969, which is the start of pvContactNotes.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11955
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral56() As LiteralControl
            ' Literal56 opens pvContactNotes. Index 49282 is used nowhere else in this class.
            ' 12025 + 18 = 12043, which is the start of edContactNotes.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(49282))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 12025
            traceData(3) = 18
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdContactNotes() As TextBox
            ' This box uses the same 20-row multi-line setup as edNotes. 12043 + 151 = 12194,
            ' which is the start of Literal57.
            Dim ctrl As TextBox = New TextBox()
            edContactNotes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = Global.A.M.A(100608)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            ctrl.Rows = 20
            ctrl.TextMode = TextBoxMode.MultiLine
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 12043
            traceData(3) = 151
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral57() As LiteralControl
            ' Literal57 closes pvContactNotes with the 14-long separator index 45723, not the
            ' 38-long closer the other pages use. 12194 + 14 = 12208, which is 22 short of the
            ' page's end at 12230.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 12194
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildPvContactNotes() As Telerik.Web.UI.RadPageView
            Dim ctrl As Telerik.Web.UI.RadPageView = New Telerik.Web.UI.RadPageView()
            pvcontactnotes = ctrl
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, Control).ID = Global.A.M.A(99392)
            Dim child1 As LiteralControl = BuildLiteral56()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As TextBox = BuildEdContactNotes()
            parser.AddParsedSubObject(child2)
            Dim child3 As LiteralControl = BuildLiteral57()
            parser.AddParsedSubObject(child3)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 11969 + 261 = 12230, which is the start of Literal58. pvContactNotes is the fourth
            ' page view and lines up with tab index 3.
            traceData(2) = 11969
            traceData(3) = 261
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral58() As LiteralControl
            ' Literal58 is the last child of mp. 12230 + 30 = 12260, which is 23 short of mp's end
            ' at 12283.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(100637))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 12230
            traceData(3) = 30
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Page views are added in the same order as the tabs in BuildTabs. Each tab finds its page
        ''' view by PageViewID.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildMp() As Telerik.Web.UI.RadMultiPage
            ' The page views are added after SelectedIndex has been assigned. Each page view is
            ' preceded by a literal, so mp receives nine children in all.
            Dim ctrl As Telerik.Web.UI.RadMultiPage = New Telerik.Web.UI.RadMultiPage()
            mp = ctrl
            DirectCast(ctrl, Control).TemplateControl = Me
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, Control).ID = Global.A.M.A(99426)
            ' Must equal ts.SelectedIndex in BuildTs (both 2), or one tab is highlighted while a
            ' different page is showing.
            ctrl.SelectedIndex = 2
            Dim child1 As LiteralControl = BuildLiteral34()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As Telerik.Web.UI.RadPageView = BuildPvPostal()
            parser.AddParsedSubObject(child2)
            Dim child3 As LiteralControl = BuildLiteral43()
            parser.AddParsedSubObject(child3)
            Dim child4 As Telerik.Web.UI.RadPageView = BuildPvPhysical()
            parser.AddParsedSubObject(child4)
            Dim child5 As LiteralControl = BuildLiteral52()
            parser.AddParsedSubObject(child5)
            Dim child6 As Telerik.Web.UI.RadPageView = BuildPvNotes()
            parser.AddParsedSubObject(child6)
            Dim child7 As LiteralControl = BuildLiteral55()
            parser.AddParsedSubObject(child7)
            Dim child8 As Telerik.Web.UI.RadPageView = BuildPvContactNotes()
            parser.AddParsedSubObject(child8)
            Dim child9 As LiteralControl = BuildLiteral58()
            parser.AddParsedSubObject(child9)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 6914 + 5369 = 12283, which is where BuildLiteral59 starts.
            traceData(2) = 6914
            traceData(3) = 5369
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral59() As LiteralControl
            ' Literal59 is a direct child of the content, placed after mp. Index 44249 is used
            ' only here. 12283 + 18 = 12301, which is the start of rt1.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(44249))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 12283
            traceData(3) = 18
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Time view shared by dtContractExpires.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildRt1() As Telerik.Web.UI.RadTimeView
            ' rt1 sits in the content container, outside divC2, yet it shares a naming container
            ' with dtContractExpires, because HtmlGenericControl is not a naming container.
            Dim ctrl As Telerik.Web.UI.RadTimeView = New Telerik.Web.UI.RadTimeView()
            rt1 = ctrl
            DirectCast(ctrl, Control).TemplateControl = Me
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            ' Index 85930 is also used as SharedTimeViewID in BuildDtContractExpires. Renaming one
            ' side breaks the picker's time view.
            DirectCast(ctrl, Control).ID = Global.A.M.A(85930)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 12301 + 47 = 12348, which is the start of Literal60.
            traceData(2) = 12301
            traceData(3) = 47
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral60() As LiteralControl
            ' Literal60 sits between rt1 and rc1. 12348 + 6 = 12354, which is the start of rc1.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(23893))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 12348
            traceData(3) = 6
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Calendar shared by dtContractExpires.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildRc1() As Telerik.Web.UI.RadCalendar
            Dim ctrl As Telerik.Web.UI.RadCalendar = New Telerik.Web.UI.RadCalendar()
            rc1 = ctrl
            DirectCast(ctrl, Control).TemplateControl = Me
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            ' Index 85923 is also used as SharedCalendarID in BuildDtContractExpires. Renaming one
            ' side breaks the picker's calendar.
            DirectCast(ctrl, Control).ID = Global.A.M.A(85923)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' 12354 + 47 = 12401, which is where Literal61 begins. rt1 and rc1 have equal
            ' 47-character spans.
            traceData(2) = 12354
            traceData(3) = 47
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral61() As LiteralControl
            ' Literal61 is the last control added to the content. Index 100698 is used only here,
            ' and its span ends at 12401 + 8 = 12409.
            Dim ctrl As LiteralControl = New LiteralControl(Global.A.M.A(100698))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 12401
            traceData(3) = 8
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Content for the master page placeholder. The order is: error box, divC1, divC2, custom
        ''' fields, tab strip, multi page, then the shared time view and calendar. Each control
        ''' added directly here sets TemplateControl.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildContent(ByVal container As Control)
            ' This method runs each time the content template is instantiated into its container.
            ' Each run creates a fresh set of controls and repoints every base-class field at the
            ' new instances.
            Dim child1 As LiteralControl = Me.BuildLiteral1()
            ' The container is cast to IParserAccessor once, and that one reference adds all 18
            ' children in the order they render.
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(child1)
            Dim child2 As HtmlGenericControl = BuildDivError()
            parser.AddParsedSubObject(child2)
            Dim child3 As LiteralControl = BuildLiteral4()
            parser.AddParsedSubObject(child3)
            Dim child4 As HtmlGenericControl = BuildDivC1()
            parser.AddParsedSubObject(child4)
            Dim child5 As LiteralControl = BuildLiteral16()
            parser.AddParsedSubObject(child5)
            Dim child6 As HtmlGenericControl = BuildDivC2()
            parser.AddParsedSubObject(child6)
            Dim child7 As LiteralControl = BuildLiteral28()
            parser.AddParsedSubObject(child7)
            Dim child8 As HtmlGenericControl = BuildCustomFields()
            parser.AddParsedSubObject(child8)
            Dim child9 As LiteralControl = BuildLiteral31()
            parser.AddParsedSubObject(child9)
            Dim child10 As LiteralControl = BuildLiteral32()
            parser.AddParsedSubObject(child10)
            ' ts is added before mp, so the strip renders above the page views. The link between
            ' the two comes from MultiPageID, not from this order.
            Dim child11 As Telerik.Web.UI.RadTabStrip = BuildTs()
            parser.AddParsedSubObject(child11)
            Dim child12 As LiteralControl = BuildLiteral33()
            parser.AddParsedSubObject(child12)
            Dim child13 As Telerik.Web.UI.RadMultiPage = BuildMp()
            parser.AddParsedSubObject(child13)
            Dim child14 As LiteralControl = BuildLiteral59()
            parser.AddParsedSubObject(child14)
            ' rt1 and rc1 are added last, after divC2, which holds the picker that refers to them
            ' by ID.
            Dim child15 As Telerik.Web.UI.RadTimeView = BuildRt1()
            parser.AddParsedSubObject(child15)
            Dim child16 As LiteralControl = BuildLiteral60()
            parser.AddParsedSubObject(child16)
            Dim child17 As Telerik.Web.UI.RadCalendar = BuildRc1()
            parser.AddParsedSubObject(child17)
            Dim child18 As LiteralControl = BuildLiteral61()
            parser.AddParsedSubObject(child18)
        End Sub

        ''' <summary>
        ''' Page-level settings, plus registration of BuildContent as the content template.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildTree(ByVal target As headofficeedit_aspx)
            ' Same string index as dependencies(1). MasterPageFile can only be set up to PreInit,
            ' and this runs earlier, during FrameworkInitialize.
            target.MasterPageFile = Global.A.M.A(52694)
            target.Title = ""
            ' Posted values and event arguments on this page are not checked against what was
            ' rendered.
            target.EnableEventValidation = False
            ' InitializeCulture is overridable on Page. Whatever the base class does there happens
            ' before any content control is built.
            InitializeCulture()
            ' Index 51967 must be the ID of a ContentPlaceHolder in the master page. Otherwise
            ' ASP.NET throws when it applies the master page.
            AddContentTemplate(Global.A.M.A(51967), New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.BuildContent)))
            ' The literal from index 2401 becomes a direct child of the page itself. Every control
            ' BuildContent creates goes inside the content template instead.
            Dim parser As IParserAccessor = target
            parser.AddParsedSubObject(New LiteralControl(Global.A.M.A(2401)))
        End Sub

        ''' <summary>
        ''' Runs the base class first, then builds the tree, then attaches the dependencies.
        ''' fileDependencies is Shared and set by the first constructor, so it already holds the
        ''' list when any instance gets here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base FrameworkInitialize runs first, so whatever HeadOfficeEdit sets up there is
            ' in place before BuildTree assigns MasterPageFile and registers the content template.
            MyBase.FrameworkInitialize()
            ' Me is passed as target, so BuildTree's settings land on this same instance.
            ' Page.ProcessRequest calls FrameworkInitialize once per request, before PreInit,
            ' which is also why AddContentTemplate is reached only once per instance.
            Me.BuildTree(Me)
            ' Registers the four paths from the constructor as file dependencies of this response,
            ' so a cached copy of it is dropped when any of those files changes.
            AddWrappedFileDependencies(fileDependencies)
        End Sub

        ''' <summary>
        ''' ASP.NET mixes the page type's hash code into view state validation. View state rendered
        ''' while this method returned one constant fails validation on a postback handled by a
        ''' class returning a different one.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 100589088
        End Function

        ''' <summary>
        ''' The override passes the request straight to Page.ProcessRequest, which calls
        ''' FrameworkInitialize and then runs the page life cycle. It adds no behaviour of its own.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
