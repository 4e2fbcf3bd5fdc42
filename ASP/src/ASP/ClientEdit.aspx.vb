Imports GARRATO.GarroNex.BLL
Imports Unit = System.Web.UI.WebControls.Unit
Imports Telerik.Web.UI
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Reflection

Namespace ASP
    ''' <summary>
    ''' clientedit_aspx derives from ClientEdit and supplies its control tree. FrameworkInitialize
    ''' calls BuildPage, which sets the master file and registers BuildContent as a content
    ''' template. When the master later runs that template, BuildContent calls the Build functions
    ''' in a fixed nesting order. Each Build function creates one control, stores it in the
    ''' inherited field of the same name where one exists, configures it, adds any children, and
    ''' passes it to PageInspectorSetTraceData.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class clientedit_aspx
        Inherits ClientEdit

        ''' <summary>
        ''' Shared across every instance in the application domain. The dependency list is built by
        ''' the first instance only, and later instances reuse it.
        ''' </summary>
        Private Shared initialized As Boolean

        ''' <summary>
        ''' Holds whatever GetWrappedFileDependencies returned. It is typed Object because this
        ''' class only hands it back to AddWrappedFileDependencies and never reads into it. It stays
        ''' Nothing until the first constructor has run through its If block.
        ''' </summary>
        Private Shared fileDependencies As Object

        ''' <summary>
        ''' ASP.NET creates a new page object for every request, so this runs once per request. Only
        ''' the first instance in the application domain builds the dependency list. Later instances
        ''' just set the virtual path and the script timeout.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Sub New()
            ' This is set in the constructor, before FrameworkInitialize, so the path is known
            ' while the control tree is built and "~" URLs are resolved.
            Me.AppRelativeVirtualPath = StringTable.Lookup(104015)
            ' fileDependencies is assigned before the flag is set, so an instance that skips this
            ' block finds it already filled.
            If Not initialized Then
                ' Dim dependencies(3) creates four slots, 0 through 3. Adding a fifth file means
                ' raising the bound to 4 and filling dependencies(4).
                Dim dependencies(3) As String
                ' This is the same key as AppRelativeVirtualPath above, so the page's own file is
                ' one of the watched dependencies.
                dependencies(0) = StringTable.Lookup(104015)
                ' This is the same key as MasterPageFile in BuildPage, so a change to the master
                ' file is tracked for this page as well.
                dependencies(1) = StringTable.Lookup(52694)
                ' These two entries are watched like the first two. Their keys appear nowhere else
                ' in this class, so no other setting here has to stay in step with them.
                dependencies(2) = StringTable.Lookup(96967)
                dependencies(3) = StringTable.Lookup(104050)
                ' The list is wrapped once here and registered on every request by
                ' AddWrappedFileDependencies in FrameworkInitialize. Output cached for the page is
                ' dropped when any listed file changes.
                fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' The flag is set last. If GetWrappedFileDependencies throws, initialized stays
                ' False and the next instance tries the whole block again instead of using a
                ' half-filled field.
                initialized = True
            End If
            ' ScriptTimeout is measured in seconds. 30000000 seconds is about 347 days (30,000,000
            ' / 86,400 ≈ 347.2).
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' This is resolved once, when the class is first used. If the helper type or its method
        ''' cannot be found, the field stays Nothing and every PageInspectorSetTraceData call does
        ''' nothing. The control tree is built the same way either way.
        ''' </summary>
        Private Shared setTraceDataMethod As MethodInfo = PageInspectorLoadHelper(StringTable.Lookup(25258))

        ''' <summary>
        ''' This builds the first child of the content container, ahead of the error div. Each of
        ''' the 18 controls that BuildContent adds directly gets TemplateControl = Me, as this
        ''' literal does. No control nested deeper in the tree sets it.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral1() As LiteralControl
            ' A LiteralControl writes its text to the response exactly as given, without HTML
            ' encoding. Whatever markup the string table returns for this key is therefore emitted
            ' as is.
            Dim ctrl As New LiteralControl(StringTable.Lookup(85869))
            ctrl.TemplateControl = Me
            ' Dim traceData(4) creates five slots, 0 through 4. Slot 1 is never assigned and is
            ' passed as Nothing. The values in slots 2 to 4 are handed to the reflected helper
            ' unchanged. The same five-slot layout is repeated in every Build function and must
            ' stay the same in all of them.
            Dim traceData(4) As Object
            ' Slot 0 always holds the control that was just built, so the helper receives the
            ' object itself rather than its ID.
            traceData(0) = ctrl
            traceData(2) = 434
            traceData(3) = 8
            ' Slot 4 is True in every literal builder in this class and False in every other
            ' builder.
            traceData(4) = True
            ' This call comes after the control is fully configured, so the helper sees the
            ' properties this function set. It does not see anything the parent or code-behind
            ' sets later.
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This returns the public method named helperName on a type whose name is read from the
        ''' string table. Its only caller is the initializer of setTraceDataMethod, so it runs once
        ''' per application domain when the class is first used. The type name is fixed here, and
        ''' only the method name comes in as a parameter.
        ''' </summary>
        Private Shared Function PageInspectorLoadHelper(helperName As String) As MethodInfo
            ' With throwOnError False, Type.GetType returns Nothing instead of throwing when the
            ' type cannot be loaded. ignoreCase False makes the name match case-sensitive.
            Dim helperType As Type = Type.GetType(StringTable.Lookup(23479), False, False)
            ' When the type cannot be loaded, this check fails and the function falls through to
            ' Return Nothing. That leaves setTraceDataMethod empty and turns every trace call into
            ' a no-op.
            If helperType IsNot Nothing Then
                ' GetMethod returns Nothing when no public method has this name. It throws
                ' AmbiguousMatchException when several overloads share the name. Because this runs
                ' from a Shared field initializer, such an exception would surface as a failure to
                ' initialize the whole class.
                Return helperType.GetMethod(helperName)
            End If
            ' Nothing is also what GetMethod yields when the type loads but has no matching
            ' method. Callers therefore see the same result for both kinds of failure.
            Return Nothing
        End Function

        ''' <summary>
        ''' Every Build function ends by calling this with its own five-slot array. Because of the
        ''' Nothing check, building the tree never depends on whether the helper exists. The array
        ''' is created fresh on each call and not kept afterwards.
        ''' </summary>
        Private Sub PageInspectorSetTraceData(parameters As Object())
            If setTraceDataMethod IsNot Nothing Then
                ' Passing Nothing as the target means a Shared method is called. The array is
                ' passed as that method's argument list, so its length must equal the method's
                ' parameter count, or Invoke throws TargetParameterCountException.
                setTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        ''' <summary>
        ''' This is the first child of the error div, rendered before phErrors. Key 37583 is also
        ''' used by BuildLiteral34, BuildLiteral37 and BuildLiteral38, so those four literals render
        ''' the same text.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral2() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(37583))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 509
            traceData(3) = 10
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the placeholder inside the error div. It is created empty, so anything it
        ''' shows must be added to phErrors at run time. Even then, nothing appears unless divError
        ''' is made visible, because a hidden parent renders none of its children.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPhErrors() As PlaceHolder
            Dim ctrl As New PlaceHolder()
            ' The control is stored in the inherited field of the same name before it is
            ' configured. This is how code-behind in ClientEdit reaches it. The same pattern holds
            ' in every Build function that assigns a field.
            phErrors = ctrl
            ' This ID is the name that FindControl calls must use to reach the placeholder.
            ctrl.ID = StringTable.Lookup(45752)
            ' Controls added to phErrors at run time are not re-created on postback in any case.
            ' With view state off, their state is also kept out of the page's view state.
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 519
            traceData(3) = 88
            ' The placeholder is not a literal, so slot 4 is False here.
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the last child of the error div, after phErrors. Key 23893 is shared with
        ''' BuildLiteral4, BuildLiteral16, BuildLiteral33, BuildLiteral35 and BuildLiteral71.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral3() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(23893))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 607
            traceData(3) = 6
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the error div around phErrors.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildDivError() As HtmlGenericControl
            ' The tag name comes from key 45769. BuildDivC1, BuildDivC2 and BuildCustomFields use
            ' the same key, so all four containers render the same kind of element.
            Dim ctrl As New HtmlGenericControl(StringTable.Lookup(45769))
            ' The field is filled before ID, the attribute and Visible are set, but nothing reads
            ' divError while the tree is being built. Code-behind sees only the finished control.
            divError = ctrl
            ctrl.TemplateControl = Me
            ' The ID is set before the raw attribute here, and after it in BuildCustomFields. The
            ' attribute goes into the Attributes collection and does not interact with ID, so
            ' either order gives the same result.
            ctrl.ID = StringTable.Lookup(45776)
            ' SetAttribute writes the attribute straight onto the rendered div, outside the typed
            ' properties.
            CType(ctrl, IAttributeAccessor).SetAttribute(StringTable.Lookup(45793), StringTable.Lookup(45804))
            ' The error block starts hidden. A hidden server control renders neither itself nor
            ' its children, including phErrors, until code sets Visible to True.
            ctrl.Visible = False
            ' Each child is built and then added before the next one is built. Their trace calls
            ' therefore run in render order: Literal2, phErrors, Literal3.
            Dim child1 As LiteralControl = BuildLiteral2()
            ' For these controls, AddParsedSubObject ends up adding the child to the Controls
            ' collection. It is the same entry point the page parser uses for markup children.
            Dim parser As IParserAccessor = ctrl
            ' Children are rendered in the order they are added, so phErrors always sits between
            ' the two literals.
            parser.AddParsedSubObject(child1)
            Dim child2 As PlaceHolder = BuildPhErrors()
            parser.AddParsedSubObject(child2)
            Dim child3 As LiteralControl = BuildLiteral3()
            parser.AddParsedSubObject(child3)
            ' The div's own trace call comes after all three children have made theirs. In every
            ' container builder here the helper sees the children before their parent.
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 442
            ' Slots 2 and 3 hold the fixed numbers given for this control. They are passed on
            ' unchanged, and nothing in this class reads them back.
            traceData(3) = 177
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the second top-level literal, placed between the error div and the first field
        ''' block. It uses the same text key as BuildLiteral3.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral4() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(23893))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 619
            traceData(3) = 6
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This opens the first field block, ahead of ckActive. Key 97467 is reused only by
        ''' BuildLiteral17, which opens the second block.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral5() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97467))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 656
            traceData(3) = 41
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the first input of divC1. Its caption comes from its own Text, so unlike the
        ''' text boxes it has no separate Label paired with it.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildCkActive() As CheckBox
            Dim ctrl As New CheckBox()
            ckActive = ctrl
            ' ApplyStyleSheetSkin runs before any property is set. The explicit values set below
            ' therefore win over the style sheet theme's skin. Moving the call after them would
            ' let the skin overwrite values such as Width. Every control built with this call
            ' follows the same order.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(97550)
            ctrl.Text = StringTable.Lookup(97567)
            ' Most fields in this class use the same 100 percent width. ckUsesBanking,
            ' ckSendNotification and dtContractExpires set no width of their own.
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' With view state off, a Text or other property set from code-behind is not kept
            ' across postbacks and must be set again on every request.
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 697
            traceData(3) = 129
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between ckActive and the name caption. Key 97612 supplies every
        ''' separator between field pairs in divC1 and nearly all of those in divC2, so changing
        ''' that one string changes all of those gaps at once.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral6() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 826
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the caption for edName and is added to divC1 just before it. Here
        ''' EnableViewState is turned off before Text is set, while BuildCkActive does it the other
        ''' way round. For these properties the order does not change what renders.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel2() As Label
            Dim ctrl As New Label()
            Label2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(53274)
            ' With view state off, text this label gets from code-behind returns to the value set
            ' here on each postback.
            ctrl.EnableViewState = False
            ' The caption is read from the string table once per request, while the tree is built.
            ' Changing the table entry changes the caption on the next request without touching
            ' this code.
            ctrl.Text = StringTable.Lookup(103196)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' AssociatedControlID uses the same key as edName's ID. With it set, the Label renders
            ' as an HTML label for that text box, so clicking the caption focuses the box. The two
            ' keys must change together.
            ctrl.AssociatedControlID = StringTable.Lookup(97776)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 883
            traceData(3) = 161
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the single-line name box and adds it right after Label2 in divC1. No
        ''' TextMode, MaxLength or validator is attached here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdName() As TextBox
            Dim ctrl As New TextBox()
            edName = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ' The ID is set after ApplyStyleSheetSkin. The skin is matched by SkinID, not by ID,
            ' so this order does not affect which skin applies.
            ctrl.ID = StringTable.Lookup(97776)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' The typed text still comes back on postback from the posted form, which does not
            ' depend on view state. Only values set by code-behind and not posted are lost between
            ' requests.
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1044
            traceData(3) = 112
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between edName and the account number caption. It has the same key
        ''' as the other divC1 separators.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral7() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1156
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the caption for edAccountNumber. Like Label2, it turns view state off before
        ''' setting Text and is added directly before its box.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel1() As Label
            Dim ctrl As New Label()
            Label1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(53349)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(103237)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' AssociatedControlID uses the same key as edAccountNumber's ID, so this caption is
            ' bound to that text box.
            ctrl.AssociatedControlID = StringTable.Lookup(97856)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1213
            traceData(3) = 179
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the account number box. No MaxLength is set, so the browser accepts any
        ''' length. In this class only the two country-code boxes have a limit.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdAccountNumber() As TextBox
            Dim ctrl As New TextBox()
            edAccountNumber = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(97856)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1392
            traceData(3) = 121
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between the account number and the contact caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral8() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1513
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the caption for edContact. Its ID key, 97887, is separate from the key of
        ''' the box it labels.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel7() As Label
            Dim ctrl As New Label()
            Label7 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(97887)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(97900)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' AssociatedControlID uses the same key as edContact's ID, so this caption is bound to
            ' that text box.
            ctrl.AssociatedControlID = StringTable.Lookup(97947)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1570
            traceData(3) = 167
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the contact box. It is a plain single-line text box with view state off, so
        ''' code-behind must set any default text on every request.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdContact() As TextBox
            Dim ctrl As New TextBox()
            edContact = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(97947)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1737
            traceData(3) = 115
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between the contact box and the e-mail caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral9() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1852
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the caption for edEmail, added just before it in divC1.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel16() As Label
            Dim ctrl As New Label()
            Label16 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(97966)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(97981)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' AssociatedControlID uses the same key as edEmail's ID, so this caption is bound to
            ' that text box.
            ctrl.AssociatedControlID = StringTable.Lookup(98024)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 1909
            traceData(3) = 164
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the e-mail box. No TextMode is set, so it renders as an ordinary text input,
        ''' and no format check is attached here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdEmail() As TextBox
            Dim ctrl As New TextBox()
            edEmail = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98024)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 2073
            traceData(3) = 113
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between the e-mail box and the first phone caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral10() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 2186
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the first of five phone captions. BuildLabel17 to BuildLabel21 differ only
        ''' in their field, their ID and Text keys, and their trace numbers.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel17() As Label
            Dim ctrl As New Label()
            Label17 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98039)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(98054)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' AssociatedControlID uses the same key as edPhone1's ID. Each phone label below
            ' points at its own phone box in the same way.
            ctrl.AssociatedControlID = StringTable.Lookup(98099)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 2243
            traceData(3) = 166
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the first of five phone boxes. BuildEdPhone1 to BuildEdPhone5 are identical
        ''' apart from their field, their ID key and their trace numbers. Adding a sixth means
        ''' adding a matching label, box and separator builder and inserting all three into
        ''' BuildDivC1.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdPhone1() As TextBox
            Dim ctrl As New TextBox()
            edPhone1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98099)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 2409
            traceData(3) = 114
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between edPhone1 and the second phone caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral11() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 2523
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the second phone caption, added just before edPhone2.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel18() As Label
            Dim ctrl As New Label()
            Label18 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98116)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(98131)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' This points at edPhone2 by sharing its ID key.
            ctrl.AssociatedControlID = StringTable.Lookup(98176)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 2580
            traceData(3) = 166
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the second phone box. It has the same settings as edPhone1.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdPhone2() As TextBox
            Dim ctrl As New TextBox()
            edPhone2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98176)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 2746
            traceData(3) = 114
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between edPhone2 and the third phone caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral12() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 2860
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the third phone caption, added just before edPhone3.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel19() As Label
            Dim ctrl As New Label()
            Label19 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98193)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(98208)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' This points at edPhone3 by sharing its ID key.
            ctrl.AssociatedControlID = StringTable.Lookup(98253)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 2917
            traceData(3) = 166
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the third phone box. It has the same settings as the other phone boxes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdPhone3() As TextBox
            Dim ctrl As New TextBox()
            edPhone3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98253)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3083
            traceData(3) = 114
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between edPhone3 and the fourth phone caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral13() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3197
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the fourth phone caption, added just before edPhone4.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel20() As Label
            Dim ctrl As New Label()
            Label20 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98270)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(98285)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' This points at edPhone4 by sharing its ID key.
            ctrl.AssociatedControlID = StringTable.Lookup(98330)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3254
            traceData(3) = 166
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the fourth phone box.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdPhone4() As TextBox
            Dim ctrl As New TextBox()
            edPhone4 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98330)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3420
            traceData(3) = 114
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between edPhone4 and the fifth phone caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral14() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3534
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the fifth phone caption. Its ID key, 94229, sits apart from the keys of the
        ''' other phone captions, and nothing else here depends on that.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel21() As Label
            Dim ctrl As New Label()
            Label21 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ' This ID is the name code-behind or FindControl must use for the caption. It is not
            ' the key that links it to edPhone5.
            ctrl.ID = StringTable.Lookup(94229)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(98347)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' This points at edPhone5 by sharing its ID key.
            ctrl.AssociatedControlID = StringTable.Lookup(98392)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3591
            traceData(3) = 166
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the last phone box and the last input of divC1.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdPhone5() As TextBox
            Dim ctrl As New TextBox()
            edPhone5 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98392)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3757
            traceData(3) = 114
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the closing literal of divC1, after edPhone5. Key 98409 is reused by
        ''' BuildLiteral32, which closes divC2 the same way.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral15() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(98409))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3871
            traceData(3) = 22
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds divC1 from 30 children in render order: an opening literal, ckActive, then
        ''' nine caption-and-box pairs (name, account number, contact, e-mail and five phones), each
        ''' pair preceded by a separator literal, and finally a closing literal. Inserting a field
        ''' means adding its label, box and separator in the right place among these calls.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildDivC1() As HtmlGenericControl
            ' This builds the first field block. Label and input pairs render in the order they
            ' are added, with each literal rendered between them as given.
            Dim ctrl As New HtmlGenericControl(StringTable.Lookup(45769))
            ' The field is filled before any child is built, but none of the child builders read
            ' divC1, so this order is not relied on during building.
            divC1 = ctrl
            ctrl.TemplateControl = Me
            ' Setting the ID before the children are added gives them a naming parent with its
            ' final ID. This matters for any client ID that is computed later from the chain of
            ' IDs.
            ctrl.ID = StringTable.Lookup(98454)
            ' The children are created one at a time in the same sequence as they are added, so
            ' each Build function's trace call follows the render order.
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
            ' This array is the same five-slot layout as in the children's builders. It is filled
            ' only after all 30 children are in place.
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 625
            traceData(3) = 3274
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the top-level literal between divC1 and divC2. It uses the same text key as
        ''' BuildLiteral3.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral16() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(23893))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3899
            traceData(3) = 6
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This opens divC2, ahead of the region caption, and uses the same key as BuildLiteral5.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral17() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97467))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3936
            traceData(3) = 41
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the caption for cbRegion. Unlike the captions in divC1, it sets no
        ''' AssociatedControlID, so it renders as a span rather than a label element bound to the
        ''' combo box. The same holds for every other caption in divC2 and in the page views.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel3() As Label
            Dim ctrl As New Label()
            Label3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(55420)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(98465)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3977
            traceData(3) = 123
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the region combo box. No items are defined here, so the list is empty until
        ''' code-behind fills it on each request.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildCbRegion() As RadComboBox
            Dim ctrl As New RadComboBox()
            cbRegion = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ' This ID is how code-behind or FindControl reaches the combo box. No caption refers
            ' to it.
            ctrl.ID = StringTable.Lookup(98488)
            ' With view state off, items added to the combo box from code-behind are not kept
            ' across postbacks. They have to be loaded again on every request before the posted
            ' selection is read. The same applies to the other RadComboBox fields.
            ctrl.EnableViewState = False
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' As the user types, the first item whose text starts with the typed text is
            ' highlighted.
            ctrl.MarkFirstMatch = True
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4100
            traceData(3) = 170
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between cbRegion and hlWebAddress.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral18() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4270
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the link placed before edWebAddress. No NavigateUrl is set here, so until
        ''' code-behind sets one the anchor renders with no address.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildHlWebAddress() As HyperLink
            Dim ctrl As New HyperLink()
            hlWebAddress = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98505)
            ' Target comes from key 12577, the same key used by hlCountryCode and hlPCountryCode,
            ' so all three open links the same way.
            ctrl.Target = StringTable.Lookup(12577)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' Unlike the text boxes and labels around it, this link keeps view state. Text or
            ' NavigateUrl set from code-behind survives a postback without being set again.
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4327
            traceData(3) = 93
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the short literal between hlWebAddress and edWebAddress. Key 45723 is also used
        ''' by BuildLiteral21, 28, 30, 39, 48, 57, 59, 60, 62, 63, 65, 66 and 68.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral19() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4420
            traceData(3) = 14
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the web address text box. It and hlWebAddress are separate controls, and
        ''' nothing in this class copies one into the other.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdWebAddress() As TextBox
            Dim ctrl As New TextBox()
            edWebAddress = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98530)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4434
            traceData(3) = 97
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between edWebAddress and the dispatch zone caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral20() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4531
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the dispatch zone caption. Unlike most captions in divC2, it is followed by
        ''' a 45723 literal before its combo box, as the web address link is.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLblDispatchZone() As Label
            Dim ctrl As New Label()
            lblDispatchZone = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(103296)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(103327)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4588
            traceData(3) = 128
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the short literal between lblDispatchZone and cbDispatchZone.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral21() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4716
            traceData(3) = 14
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the dispatch zone combo box. It has the same settings as cbRegion and is
        ''' likewise empty until filled.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildCbDispatchZone() As RadComboBox
            Dim ctrl As New RadComboBox()
            cbDispatchZone = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(103362)
            ctrl.EnableViewState = False
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.MarkFirstMatch = True
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4730
            traceData(3) = 151
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between cbDispatchZone and the client group caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral22() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4881
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' btnClientGroup is built as a Label, so it raises no click event. With no
        ''' AssociatedControlID it renders as plain text just before cbClientGroup.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildBtnClientGroup() As Label
            Dim ctrl As New Label()
            btnClientGroup = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98555)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(98584)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 4938
            traceData(3) = 126
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the client group combo box. It has the same settings as the other combo
        ''' boxes in divC2.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildCbClientGroup() As RadComboBox
            Dim ctrl As New RadComboBox()
            cbClientGroup = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98617)
            ctrl.EnableViewState = False
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.MarkFirstMatch = True
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5064
            traceData(3) = 175
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between cbClientGroup and the template caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral23() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5239
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the caption for cbTemplate. Its ID key, 94348, sits apart from the rest of
        ''' divC2's keys.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel22() As Label
            Dim ctrl As New Label()
            Label22 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(94348)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(103391)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5296
            traceData(3) = 142
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the template combo box. It is empty until code-behind loads items, as with
        ''' the other combo boxes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildCbTemplate() As RadComboBox
            Dim ctrl As New RadComboBox()
            cbTemplate = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(103450)
            ctrl.EnableViewState = False
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.MarkFirstMatch = True
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5438
            traceData(3) = 172
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between cbTemplate and ckBillHeadOffice.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral24() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5610
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds a check box with its own caption, placed just before the head office caption
        ''' and combo box. With view state off, its checked state still comes back from the posted
        ''' form on each postback.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildCkBillHeadOffice() As CheckBox
            Dim ctrl As New CheckBox()
            ckBillHeadOffice = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(103471)
            ctrl.Text = StringTable.Lookup(103504)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5667
            traceData(3) = 145
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between ckBillHeadOffice and btnHeadOffice.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral25() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5812
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' btnHeadOffice is a Label, like btnClientGroup. It renders text before cbHeadOffice and
        ''' has no event of its own.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildBtnHeadOffice() As Label
            Dim ctrl As New Label()
            btnHeadOffice = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(103565)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(103592)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5869
            traceData(3) = 124
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the head office combo box. It has the same settings as the other combo
        ''' boxes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildCbHeadOffice() As RadComboBox
            Dim ctrl As New RadComboBox()
            cbHeadOffice = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(103623)
            ctrl.EnableViewState = False
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.MarkFirstMatch = True
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 5993
            traceData(3) = 174
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between cbHeadOffice and btnContract.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral26() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 6167
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' btnContract is a Label placed before cbContractID, built the same way as btnHeadOffice.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildBtnContract() As Label
            Dim ctrl As New Label()
            btnContract = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98644)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(98667)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 6224
            traceData(3) = 119
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the contract combo box. Its items, too, must be loaded from code-behind on
        ''' each request.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildCbContractID() As RadComboBox
            Dim ctrl As New RadComboBox()
            cbContractID = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98694)
            ctrl.EnableViewState = False
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.MarkFirstMatch = True
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 6343
            traceData(3) = 174
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between cbContractID and the expiry caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral27() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 6517
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the caption for dtContractExpires. It is followed by a 45723 literal before
        ''' the picker.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel4() As Label
            Dim ctrl As New Label()
            Label4 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(55492)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(98719)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 6574
            traceData(3) = 143
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the short literal between Label4 and dtContractExpires.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral28() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 6717
            traceData(3) = 14
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the contract expiry date and time picker. It sets no Width, unlike the
        ''' fields around it, so its size comes from its skin or the control's own default.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildDtContractExpires() As RadDateTimePicker
            ' This picker keeps view state, unlike the other inputs in the block, so a date set
            ' from code-behind survives a postback.
            Dim ctrl As New RadDateTimePicker()
            dtContractExpires = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ' This ID is separate from the two shared keys below. Only SharedCalendarID and
            ' SharedTimeViewID tie this picker to rc1 and rt1.
            ctrl.ID = StringTable.Lookup(98782)
            ' SharedCalendarID and SharedTimeViewID use the same keys as the IDs of rc1 (BuildRc1)
            ' and rt1 (BuildRt1). The picker therefore uses those two shared controls for its
            ' popups. Changing the ID key of rc1 or rt1 without changing these keys breaks that
            ' link.
            ctrl.SharedCalendarID = StringTable.Lookup(85923)
            ctrl.SharedTimeViewID = StringTable.Lookup(85930)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 6731
            traceData(3) = 153
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between dtContractExpires and ckUsesBanking.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral29() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 6884
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds a check box with no caption. The text beside it comes from hlUsesBanking,
        ''' which is added two children later with a 45723 literal between them.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildCkUsesBanking() As CheckBox
            Dim ctrl As New CheckBox()
            ckUsesBanking = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98817)
            ' An empty Text renders the check box with no caption of its own.
            ctrl.Text = ""
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 6941
            traceData(3) = 82
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the short literal between ckUsesBanking and hlUsesBanking.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral30() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7023
            traceData(3) = 14
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the link that sits beside ckUsesBanking. It has neither an address nor text
        ''' here, so it renders empty until code-behind gives it both on each request.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildHlUsesBanking() As HyperLink
            Dim ctrl As New HyperLink()
            hlUsesBanking = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(98844)
            ' With view state off, anything code-behind gives this link has to be set again on
            ' each request. It starts with empty Text.
            ctrl.EnableViewState = False
            ctrl.Text = ""
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7037
            traceData(3) = 83
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between hlUsesBanking and ckSendNotification.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral31() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(97612))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7120
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the last input of divC2. It is a check box with its own caption and no Width
        ''' set.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildCkSendNotification() As CheckBox
            Dim ctrl As New CheckBox()
            ckSendNotification = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(103648)
            ctrl.Text = StringTable.Lookup(103685)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7177
            traceData(3) = 133
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This closes divC2 with the same key that closes divC1.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral32() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(98409))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7310
            traceData(3) = 22
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds divC2 from 36 children. Each field or caption-and-field group is introduced
        ''' by a separator literal, and a closing literal comes last. Combo boxes and the picker
        ''' follow their captions directly, except where a 45723 literal sits between them.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildDivC2() As HtmlGenericControl
            ' This builds the second field block: region, web address, dispatch zone, group,
            ' template, head office, contract, expiry and the two check boxes, in that render
            ' order.
            Dim ctrl As New HtmlGenericControl(StringTable.Lookup(45769))
            ' As with divC1, the field is filled before the children are built. None of the child
            ' builders read it.
            divC2 = ctrl
            ctrl.TemplateControl = Me
            ' This ID is the naming container ID for nothing but itself. HtmlGenericControl is not
            ' a naming container, so children's client IDs do not take it as a prefix.
            ctrl.ID = StringTable.Lookup(98871)
            Dim child1 As LiteralControl = BuildLiteral17()
            Dim parser As IParserAccessor = ctrl
            ' Children are added in the same order in which they are created. Moving a pair means
            ' moving both its Build call and its AddParsedSubObject call.
            parser.AddParsedSubObject(child1)
            Dim child2 As Label = BuildLabel3()
            parser.AddParsedSubObject(child2)
            Dim child3 As RadComboBox = BuildCbRegion()
            parser.AddParsedSubObject(child3)
            Dim child4 As LiteralControl = BuildLiteral18()
            parser.AddParsedSubObject(child4)
            Dim child5 As HyperLink = BuildHlWebAddress()
            parser.AddParsedSubObject(child5)
            Dim child6 As LiteralControl = BuildLiteral19()
            parser.AddParsedSubObject(child6)
            Dim child7 As TextBox = BuildEdWebAddress()
            parser.AddParsedSubObject(child7)
            Dim child8 As LiteralControl = BuildLiteral20()
            parser.AddParsedSubObject(child8)
            Dim child9 As Label = BuildLblDispatchZone()
            parser.AddParsedSubObject(child9)
            Dim child10 As LiteralControl = BuildLiteral21()
            parser.AddParsedSubObject(child10)
            Dim child11 As RadComboBox = BuildCbDispatchZone()
            parser.AddParsedSubObject(child11)
            Dim child12 As LiteralControl = BuildLiteral22()
            parser.AddParsedSubObject(child12)
            Dim child13 As Label = BuildBtnClientGroup()
            parser.AddParsedSubObject(child13)
            Dim child14 As RadComboBox = BuildCbClientGroup()
            parser.AddParsedSubObject(child14)
            Dim child15 As LiteralControl = BuildLiteral23()
            parser.AddParsedSubObject(child15)
            Dim child16 As Label = BuildLabel22()
            parser.AddParsedSubObject(child16)
            Dim child17 As RadComboBox = BuildCbTemplate()
            parser.AddParsedSubObject(child17)
            Dim child18 As LiteralControl = BuildLiteral24()
            parser.AddParsedSubObject(child18)
            Dim child19 As CheckBox = BuildCkBillHeadOffice()
            parser.AddParsedSubObject(child19)
            Dim child20 As LiteralControl = BuildLiteral25()
            parser.AddParsedSubObject(child20)
            Dim child21 As Label = BuildBtnHeadOffice()
            parser.AddParsedSubObject(child21)
            Dim child22 As RadComboBox = BuildCbHeadOffice()
            parser.AddParsedSubObject(child22)
            Dim child23 As LiteralControl = BuildLiteral26()
            parser.AddParsedSubObject(child23)
            Dim child24 As Label = BuildBtnContract()
            parser.AddParsedSubObject(child24)
            Dim child25 As RadComboBox = BuildCbContractID()
            parser.AddParsedSubObject(child25)
            Dim child26 As LiteralControl = BuildLiteral27()
            parser.AddParsedSubObject(child26)
            Dim child27 As Label = BuildLabel4()
            parser.AddParsedSubObject(child27)
            Dim child28 As LiteralControl = BuildLiteral28()
            parser.AddParsedSubObject(child28)
            Dim child29 As RadDateTimePicker = BuildDtContractExpires()
            parser.AddParsedSubObject(child29)
            Dim child30 As LiteralControl = BuildLiteral29()
            parser.AddParsedSubObject(child30)
            Dim child31 As CheckBox = BuildCkUsesBanking()
            parser.AddParsedSubObject(child31)
            Dim child32 As LiteralControl = BuildLiteral30()
            parser.AddParsedSubObject(child32)
            Dim child33 As HyperLink = BuildHlUsesBanking()
            parser.AddParsedSubObject(child33)
            Dim child34 As LiteralControl = BuildLiteral31()
            parser.AddParsedSubObject(child34)
            Dim child35 As CheckBox = BuildCkSendNotification()
            parser.AddParsedSubObject(child35)
            Dim child36 As LiteralControl = BuildLiteral32()
            parser.AddParsedSubObject(child36)
            ' The container's trace call comes after all 36 children have made theirs.
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 3905
            traceData(3) = 3433
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the top-level literal between divC2 and the custom fields div. It has the same
        ''' key as BuildLiteral3.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral33() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(23893))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7338
            traceData(3) = 6
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This opens the custom fields div, ahead of phCustom. It uses the same key as
        ''' BuildLiteral2, which opens the error div.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral34() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(37583))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7405
            traceData(3) = 10
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the placeholder for fields added at run time. Unlike phErrors, it keeps view
        ''' state, so the state of controls placed in it can round-trip once they are re-added.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPhCustom() As PlaceHolder
            Dim ctrl As New PlaceHolder()
            ' phCustom keeps view state. Controls added to it at run time still have to be added
            ' again on every request, in the same order, for their posted values and view state to
            ' load.
            phCustom = ctrl
            ' Controls added to phCustom get client IDs based on the naming containers above them.
            ' The placeholder itself is not a naming container, so its ID does not appear in them.
            ctrl.ID = StringTable.Lookup(96740)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7415
            traceData(3) = 64
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This closes the custom fields div, after phCustom.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral35() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(23893))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7479
            traceData(3) = 6
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the custom fields div with phCustom inside it, between two literals.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildCustomFields() As HtmlGenericControl
            ' The tag key is the same as for the other three divs. The raw attribute written below
            ' uses the same name key, 45793, as divError's, but a different value key.
            Dim ctrl As New HtmlGenericControl(StringTable.Lookup(45769))
            CustomFields = ctrl
            ctrl.TemplateControl = Me
            ' This writes a raw attribute onto the rendered div, in the same way as the error div.
            CType(ctrl, IAttributeAccessor).SetAttribute(StringTable.Lookup(45793), StringTable.Lookup(61579))
            ' This ID is set after the raw attribute here, while BuildDivError sets its ID first.
            ' The two calls touch different parts of the control, so the order does not matter.
            ctrl.ID = StringTable.Lookup(96757)
            Dim child1 As LiteralControl = BuildLiteral34()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As PlaceHolder = BuildPhCustom()
            parser.AddParsedSubObject(child2)
            Dim child3 As LiteralControl = BuildLiteral35()
            parser.AddParsedSubObject(child3)
            ' The div's trace call follows those of its three children.
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7344
            traceData(3) = 147
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This top-level literal follows the custom fields div. Its key, 98882, is used nowhere
        ''' else in this class.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral36() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(98882))
            ' This is one of the 18 top-level children that BuildContent adds, so TemplateControl
            ' is set here.
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7491
            traceData(3) = 56
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the top-level literal just before the tab strip. It uses the same key as
        ''' BuildLiteral2.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral37() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(37583))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7566
            traceData(3) = 10
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the tab at index 0. Its raw attribute name key, 45145, is the same on all
        ''' six tabs, while the value key differs for each.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTabPostal() As RadTab
            Dim ctrl As New RadTab()
            tabPostal = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ' This attribute is written raw onto the tab. It does not affect which page view the
            ' tab opens.
            CType(ctrl, IAttributeAccessor).SetAttribute(StringTable.Lookup(45145), StringTable.Lookup(98995))
            ' This is the caption shown on the tab. It is read once per request while the tree is
            ' built.
            ctrl.Text = StringTable.Lookup(99014)
            ' PageViewID uses the same key as pvpostal's ID in BuildPvpostal, which ties this tab
            ' to that page view. If the keys differ, the tab has no page to show.
            ctrl.PageViewID = StringTable.Lookup(99085)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7693
            traceData(3) = 167
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the tab at index 1.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTabPhysical() As RadTab
            Dim ctrl As New RadTab()
            tabPhysical = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            CType(ctrl, IAttributeAccessor).SetAttribute(StringTable.Lookup(45145), StringTable.Lookup(99102))
            ctrl.Text = StringTable.Lookup(99125)
            ' PageViewID uses the same key as pvphysical's ID in BuildPvphysical. The two keys
            ' must stay equal.
            ctrl.PageViewID = StringTable.Lookup(99200)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 7878
            traceData(3) = 173
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the tab at index 2, the one selected on first render. Its Text key, 102891,
        ''' is far from the keys of its neighbours, but nothing here depends on that.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTabNotes() As RadTab
            Dim ctrl As New RadTab()
            tabNotes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            CType(ctrl, IAttributeAccessor).SetAttribute(StringTable.Lookup(45145), StringTable.Lookup(99221))
            ctrl.Text = StringTable.Lookup(102891)
            ' PageViewID uses the same key as pvnotes's ID in BuildPvnotes. This is the tab that
            ' SelectedIndex = 2 opens.
            ctrl.PageViewID = StringTable.Lookup(99289)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 8069
            traceData(3) = 130
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the tab at index 3.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTabPopNotes() As RadTab
            Dim ctrl As New RadTab()
            tabPopNotes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            CType(ctrl, IAttributeAccessor).SetAttribute(StringTable.Lookup(45145), StringTable.Lookup(103742))
            ctrl.Text = StringTable.Lookup(103765)
            ' PageViewID uses the same key as pvpopnotes's ID in BuildPvpopnotes. The two keys
            ' must stay equal.
            ctrl.PageViewID = StringTable.Lookup(103818)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 8217
            traceData(3) = 162
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the tab at index 4.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTabTechNotes() As RadTab
            Dim ctrl As New RadTab()
            tabTechNotes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            CType(ctrl, IAttributeAccessor).SetAttribute(StringTable.Lookup(45145), StringTable.Lookup(103839))
            ctrl.Text = StringTable.Lookup(103864)
            ' PageViewID uses the same key as pvtechnotes's ID in BuildPvtechnotes. The two keys
            ' must stay equal.
            ctrl.PageViewID = StringTable.Lookup(103915)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 8397
            traceData(3) = 163
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the tab at index 5, the last one added.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTabContactNotes() As RadTab
            Dim ctrl As New RadTab()
            tabContactNotes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            CType(ctrl, IAttributeAccessor).SetAttribute(StringTable.Lookup(45145), StringTable.Lookup(99304))
            ctrl.Text = StringTable.Lookup(99335)
            ' PageViewID uses the same key as pvcontactnotes's ID in BuildPvcontactnotes. The two
            ' keys must stay equal.
            ctrl.PageViewID = StringTable.Lookup(99392)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 8578
            traceData(3) = 172
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' The order of adding fixes the tab indexes: Postal 0, Physical 1, Notes 2, PopNotes 3,
        ''' TechNotes 4, ContactNotes 5. SelectedIndex in BuildTs relies on this order.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildTsTabs(tabs As RadTabCollection)
            ' tabs is the live Tabs collection of the strip being built in BuildTs. Adding to it
            ' fills the strip in place, which is why this is a Sub that returns nothing.
            Dim tab1 As RadTab = BuildTabPostal()
            tabs.Add(tab1)
            Dim tab2 As RadTab = BuildTabPhysical()
            tabs.Add(tab2)
            Dim tab3 As RadTab = BuildTabNotes()
            tabs.Add(tab3)
            Dim tab4 As RadTab = BuildTabPopNotes()
            tabs.Add(tab4)
            Dim tab5 As RadTab = BuildTabTechNotes()
            tabs.Add(tab5)
            Dim tab6 As RadTab = BuildTabContactNotes()
            tabs.Add(tab6)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildTs() As RadTabStrip
            ' This builds the tab strip added at the top level of the content, between
            ' BuildLiteral37 and BuildLiteral38.
            Dim ctrl As New RadTabStrip()
            ' The tab strip keeps view state, so the tab the user picked survives a postback
            ' rather than falling back to index 2.
            ts = ctrl
            ' Like the other top-level children, the strip gets TemplateControl = Me. The tabs
            ' inside it do not set it.
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ' This ID is separate from MultiPageID. Only MultiPageID links the strip to mp.
            ctrl.ID = StringTable.Lookup(99421)
            ' Index 2 is the third tab added in BuildTsTabs, which is tabNotes. BuildMp sets the
            ' same index, so on first render the visible page view (pvnotes, the third one)
            ' matches the highlighted tab. Adding, removing or reordering tabs or page views
            ' shifts both positions, so both numbers must be changed together.
            ctrl.SelectedIndex = 2
            ' This uses the same string table key as mp's ID in BuildMp. The tab strip finds its
            ' multipage by that ID, so if either key changes alone, the tabs stop switching the
            ' page views.
            ctrl.MultiPageID = StringTable.Lookup(99426)
            ' The tabs are added after SelectedIndex and MultiPageID are set. BuildTsTabs receives
            ' this strip's own collection, so the tabs belong to ts and to no other strip.
            Me.BuildTsTabs(ctrl.Tabs)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            ' The strip's trace call comes after all six tabs have been built, but tabs make no
            ' trace calls of their own.
            traceData(2) = 7576
            traceData(3) = 1227
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the top-level literal between the tab strip and the multipage. It uses the same
        ''' key as BuildLiteral2.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral38() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(37583))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 8803
            traceData(3) = 10
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the first child of mp, ahead of pvpostal. Literals placed between page views do
        ''' not count in the page view positions used by SelectedIndex.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral39() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 8876
            traceData(3) = 14
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This opens pvpostal. Key 99431 is reused only by BuildLiteral49, which opens pvphysical.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral40() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(99431))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 8940
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the delivery address caption in the postal view. Its Text key, 99546, is
        ''' shared with Label11 in the physical view.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel5() As Label
            Dim ctrl As New Label()
            Label5 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(55558)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(99546)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 8997
            traceData(3) = 152
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the multi-line delivery address box. It is the first input of pvpostal.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdDeliveryAddress() As TextBox
            Dim ctrl As New TextBox()
            edDeliveryAddress = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(99611)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            ' In MultiLine mode the box renders as a textarea. Rows = 4 sets only the visible
            ' height and does not limit how much text can be entered.
            ctrl.TextMode = TextBoxMode.MultiLine
            ctrl.Rows = 4
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 9149
            traceData(3) = 161
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between the delivery address and the city caption. Key 99646
        ''' supplies every separator inside pvpostal and pvphysical: BuildLiteral41 to
        ''' BuildLiteral45 and BuildLiteral50 to BuildLiteral54.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral41() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 9310
            traceData(3) = 81
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the city caption. Its Text key, 99810, is shared with Label12.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel6() As Label
            Dim ctrl As New Label()
            Label6 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(72290)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(99810)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 9391
            traceData(3) = 141
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the single-line city box.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdCity() As TextBox
            Dim ctrl As New TextBox()
            edCity = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(99853)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 9532
            traceData(3) = 91
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between edCity and the state caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral42() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 9623
            traceData(3) = 81
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the state or province caption. Its Text key, 99879, is shared with Label13.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel8() As Label
            Dim ctrl As New Label()
            Label8 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(99866)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(99879)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 9704
            traceData(3) = 146
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the state or province box.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdStateProv() As TextBox
            Dim ctrl As New TextBox()
            edStateProv = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(99932)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 9850
            traceData(3) = 125
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between edStateProv and the postal code caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral43() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 9975
            traceData(3) = 81
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the postal code caption. Its Text key, 99968, is shared with Label14.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel9() As Label
            Dim ctrl As New Label()
            Label9 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(99955)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(99968)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 10056
            traceData(3) = 143
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the postal code box. No length or format limit is set here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdPostal() As TextBox
            Dim ctrl As New TextBox()
            edPostal = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100015)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 10199
            traceData(3) = 93
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between edPostal and the country caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral44() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 10292
            traceData(3) = 81
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the country caption. Its Text key, 100047, is shared with Label15.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel10() As Label
            Dim ctrl As New Label()
            Label10 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100032)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(100047)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 10373
            traceData(3) = 145
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the country name box. Unlike edCountryCode, it has no MaxLength.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdCountry() As TextBox
            Dim ctrl As New TextBox()
            edCountry = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100096)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 10518
            traceData(3) = 123
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between edCountry and the country-code link.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral45() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 10641
            traceData(3) = 81
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the link shown before edCountryCode. Because NavigateUrl is fixed, the link
        ''' keeps working even though view state is left on and nothing sets it later.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildHlCountryCode() As HyperLink
            Dim ctrl As New HyperLink()
            hlCountryCode = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100115)
            ctrl.Target = StringTable.Lookup(12577)
            ' The address is fixed here. hlPCountryCode uses the same key, so both country-code
            ' links lead to the same place.
            ctrl.NavigateUrl = StringTable.Lookup(100142)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 10722
            traceData(3) = 242
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the literal between hlCountryCode and edCountryCode. Key 49081 is reused by
        ''' BuildLiteral55 in the physical view.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral46() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(49081))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 10964
            traceData(3) = 22
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the two-character country code box, the last input of pvpostal.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdCountryCode() As TextBox
            Dim ctrl As New TextBox()
            edCountryCode = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100316)
            ' MaxLength renders a two-character limit that the browser enforces. The server does
            ' not trim posted values, so longer text can still arrive.
            ctrl.MaxLength = 2
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 10986
            traceData(3) = 112
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This closes pvpostal. Key 91699 is reused by BuildLiteral56, which closes pvphysical.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral47() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(91699))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11098
            traceData(3) = 38
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the postal address page view. Its ID key is the PageViewID of tabPostal.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPvpostal() As RadPageView
            ' This builds the page view at index 0 of mp, matching tabPostal at index 0 of ts.
            Dim ctrl As New RadPageView()
            pvpostal = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(99085)
            ' This adds 20 children in render order: an opening literal, then delivery address,
            ' city, state, postal code and country as caption-and-box pairs with separators
            ' between them, then the country-code link, a short literal, the code box and a
            ' closing literal.
            Dim child1 As LiteralControl = BuildLiteral40()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As Label = BuildLabel5()
            parser.AddParsedSubObject(child2)
            Dim child3 As TextBox = BuildEdDeliveryAddress()
            parser.AddParsedSubObject(child3)
            Dim child4 As LiteralControl = BuildLiteral41()
            parser.AddParsedSubObject(child4)
            Dim child5 As Label = BuildLabel6()
            parser.AddParsedSubObject(child5)
            Dim child6 As TextBox = BuildEdCity()
            parser.AddParsedSubObject(child6)
            Dim child7 As LiteralControl = BuildLiteral42()
            parser.AddParsedSubObject(child7)
            Dim child8 As Label = BuildLabel8()
            parser.AddParsedSubObject(child8)
            Dim child9 As TextBox = BuildEdStateProv()
            parser.AddParsedSubObject(child9)
            Dim child10 As LiteralControl = BuildLiteral43()
            parser.AddParsedSubObject(child10)
            Dim child11 As Label = BuildLabel9()
            parser.AddParsedSubObject(child11)
            Dim child12 As TextBox = BuildEdPostal()
            parser.AddParsedSubObject(child12)
            Dim child13 As LiteralControl = BuildLiteral44()
            parser.AddParsedSubObject(child13)
            Dim child14 As Label = BuildLabel10()
            parser.AddParsedSubObject(child14)
            Dim child15 As TextBox = BuildEdCountry()
            parser.AddParsedSubObject(child15)
            Dim child16 As LiteralControl = BuildLiteral45()
            parser.AddParsedSubObject(child16)
            Dim child17 As HyperLink = BuildHlCountryCode()
            parser.AddParsedSubObject(child17)
            Dim child18 As LiteralControl = BuildLiteral46()
            parser.AddParsedSubObject(child18)
            Dim child19 As TextBox = BuildEdCountryCode()
            parser.AddParsedSubObject(child19)
            Dim child20 As LiteralControl = BuildLiteral47()
            parser.AddParsedSubObject(child20)
            ' The page view's trace call follows its 20 children.
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 8890
            traceData(3) = 2268
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the literal between pvpostal and pvphysical inside mp.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral48() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11158
            traceData(3) = 14
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This opens pvphysical with the same key as BuildLiteral40.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral49() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(99431))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11224
            traceData(3) = 57
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the delivery address caption in the physical view.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel11() As Label
            Dim ctrl As New Label()
            Label11 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100343)
            ctrl.EnableViewState = False
            ' This uses the same caption key as Label5 in the postal view.
            ctrl.Text = StringTable.Lookup(99546)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11281
            traceData(3) = 153
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the physical delivery address box. It is a four-row textarea like
        ''' edDeliveryAddress, but it is a separate field with its own ID key.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdPDeliveryAddress() As TextBox
            Dim ctrl As New TextBox()
            edPDeliveryAddress = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100358)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            ' Rows is set before TextMode here and after it in edDeliveryAddress. Both are plain
            ' properties, so the order makes no difference.
            ctrl.Rows = 4
            ctrl.TextMode = TextBoxMode.MultiLine
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11434
            traceData(3) = 162
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between edPDeliveryAddress and the city caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral50() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11596
            traceData(3) = 81
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the city caption in the physical view. It shares its text with Label6.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel12() As Label
            Dim ctrl As New Label()
            Label12 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100395)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(99810)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11677
            traceData(3) = 142
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the physical city box.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdPCity() As TextBox
            Dim ctrl As New TextBox()
            edPCity = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100410)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11819
            traceData(3) = 92
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between edPCity and the state caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral51() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11911
            traceData(3) = 81
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the state caption in the physical view. It shares its text with Label8.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel13() As Label
            Dim ctrl As New Label()
            Label13 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100425)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(99879)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11992
            traceData(3) = 147
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the physical state or province box.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdPStateProv() As TextBox
            Dim ctrl As New TextBox()
            edPStateProv = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100440)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 12139
            traceData(3) = 126
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between edPStateProv and the postal code caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral52() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 12265
            traceData(3) = 81
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the postal code caption in the physical view. It shares its text with
        ''' Label9.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel14() As Label
            Dim ctrl As New Label()
            Label14 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100465)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(99968)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 12346
            traceData(3) = 144
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the physical postal code box.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdPPostal() As TextBox
            Dim ctrl As New TextBox()
            edPPostal = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100480)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 12490
            traceData(3) = 123
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between edPPostal and the country caption.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral53() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 12613
            traceData(3) = 81
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the country caption in the physical view. It shares its text with Label10.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel15() As Label
            Dim ctrl As New Label()
            Label15 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100499)
            ctrl.EnableViewState = False
            ctrl.Text = StringTable.Lookup(100047)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 12694
            traceData(3) = 145
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the physical country name box.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdPCountry() As TextBox
            Dim ctrl As New TextBox()
            edPCountry = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100514)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 12839
            traceData(3) = 124
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the separator between edPCountry and the physical country-code link.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral54() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(99646))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 12963
            traceData(3) = 81
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the second country-code link. It has the same Target and NavigateUrl keys as
        ''' hlCountryCode, differing only in its ID key and trace numbers.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildHlPCountryCode() As HyperLink
            Dim ctrl As New HyperLink()
            hlPCountryCode = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100535)
            ctrl.Target = StringTable.Lookup(12577)
            ctrl.NavigateUrl = StringTable.Lookup(100142)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 13044
            traceData(3) = 243
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the literal between hlPCountryCode and edPCountryCode. It has the same key as
        ''' BuildLiteral46.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral55() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(49081))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 13287
            traceData(3) = 22
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the physical country code box, the last input of pvphysical.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdPCountryCode() As TextBox
            Dim ctrl As New TextBox()
            edPCountryCode = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100564)
            ' This has the same two-character limit as edCountryCode. It is enforced only in the
            ' browser.
            ctrl.MaxLength = 2
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 13309
            traceData(3) = 113
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This closes pvphysical with the same key as BuildLiteral47.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral56() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(91699))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 13422
            traceData(3) = 38
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the physical address page view. It reuses the caption keys of the postal
        ''' view, so the two tabs show the same field captions for different fields.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPvphysical() As RadPageView
            ' This builds the page view at index 1 of mp, matching tabPhysical. Its 20 children
            ' follow exactly the layout of pvpostal.
            Dim ctrl As New RadPageView()
            pvphysical = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(99200)
            ' The children mirror pvpostal's one for one. A field added to one address view has to
            ' be added to the other by hand if the two are to stay alike.
            Dim child1 As LiteralControl = BuildLiteral49()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As Label = BuildLabel11()
            parser.AddParsedSubObject(child2)
            Dim child3 As TextBox = BuildEdPDeliveryAddress()
            parser.AddParsedSubObject(child3)
            Dim child4 As LiteralControl = BuildLiteral50()
            parser.AddParsedSubObject(child4)
            Dim child5 As Label = BuildLabel12()
            parser.AddParsedSubObject(child5)
            Dim child6 As TextBox = BuildEdPCity()
            parser.AddParsedSubObject(child6)
            Dim child7 As LiteralControl = BuildLiteral51()
            parser.AddParsedSubObject(child7)
            Dim child8 As Label = BuildLabel13()
            parser.AddParsedSubObject(child8)
            Dim child9 As TextBox = BuildEdPStateProv()
            parser.AddParsedSubObject(child9)
            Dim child10 As LiteralControl = BuildLiteral52()
            parser.AddParsedSubObject(child10)
            Dim child11 As Label = BuildLabel14()
            parser.AddParsedSubObject(child11)
            Dim child12 As TextBox = BuildEdPPostal()
            parser.AddParsedSubObject(child12)
            Dim child13 As LiteralControl = BuildLiteral53()
            parser.AddParsedSubObject(child13)
            Dim child14 As Label = BuildLabel15()
            parser.AddParsedSubObject(child14)
            Dim child15 As TextBox = BuildEdPCountry()
            parser.AddParsedSubObject(child15)
            Dim child16 As LiteralControl = BuildLiteral54()
            parser.AddParsedSubObject(child16)
            Dim child17 As HyperLink = BuildHlPCountryCode()
            parser.AddParsedSubObject(child17)
            Dim child18 As LiteralControl = BuildLiteral55()
            parser.AddParsedSubObject(child18)
            Dim child19 As TextBox = BuildEdPCountryCode()
            parser.AddParsedSubObject(child19)
            Dim child20 As LiteralControl = BuildLiteral56()
            parser.AddParsedSubObject(child20)
            ' The page view's trace call follows its 20 children.
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 11172
            traceData(3) = 2310
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the literal between pvphysical and pvnotes inside mp.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral57() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 13482
            traceData(3) = 14
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This opens pvnotes. Key 49282 opens all four notes views, through BuildLiteral58, 61, 64
        ''' and 67.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral58() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(49282))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 13545
            traceData(3) = 18
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the notes textarea, the only input in pvnotes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdNotes() As TextBox
            Dim ctrl As New TextBox()
            edNotes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100593)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            ' Rows = 20 gives the notes tab a tall textarea. As with the address boxes, this sets
            ' height only, not a length limit.
            ctrl.Rows = 20
            ctrl.TextMode = TextBoxMode.MultiLine
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 13563
            traceData(3) = 144
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This closes pvnotes. It has the same key as the literal that separates the page views.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral59() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 13707
            traceData(3) = 14
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the notes page view. It is the one selected on first render.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPvnotes() As RadPageView
            ' This builds the page view at index 2 of mp. It has three children: opening literal,
            ' edNotes and closing literal.
            Dim ctrl As New RadPageView()
            pvnotes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(99289)
            Dim child1 As LiteralControl = BuildLiteral58()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As TextBox = BuildEdNotes()
            parser.AddParsedSubObject(child2)
            Dim child3 As LiteralControl = BuildLiteral59()
            parser.AddParsedSubObject(child3)
            ' This trace call follows the three children.
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 13496
            traceData(3) = 247
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the literal between pvnotes and pvpopnotes inside mp.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral60() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 13743
            traceData(3) = 14
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This opens pvpopnotes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral61() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(49282))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 13809
            traceData(3) = 18
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the pop-up notes textarea. It has the same settings as edNotes: 20 rows,
        ''' multi-line and no view state.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdPopUpNotes() As TextBox
            Dim ctrl As New TextBox()
            edPopUpNotes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(103938)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            ctrl.Rows = 20
            ctrl.TextMode = TextBoxMode.MultiLine
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 13827
            traceData(3) = 149
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This closes pvpopnotes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral62() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 13976
            traceData(3) = 14
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the page view at index 3. It has the same three-child shape as pvnotes, and
        ''' pvtechnotes and pvcontactnotes follow it too.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPvpopnotes() As RadPageView
            Dim ctrl As New RadPageView()
            pvpopnotes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(103818)
            Dim child1 As LiteralControl = BuildLiteral61()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As TextBox = BuildEdPopUpNotes()
            parser.AddParsedSubObject(child2)
            Dim child3 As LiteralControl = BuildLiteral62()
            parser.AddParsedSubObject(child3)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 13757
            traceData(3) = 255
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the literal between pvpopnotes and pvtechnotes inside mp.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral63() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 14012
            traceData(3) = 14
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This opens pvtechnotes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral64() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(49282))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 14079
            traceData(3) = 18
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the technical notes textarea, with the same settings as the other notes
        ''' boxes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdTechNotes() As TextBox
            Dim ctrl As New TextBox()
            edTechNotes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(103963)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            ctrl.Rows = 20
            ctrl.TextMode = TextBoxMode.MultiLine
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 14097
            traceData(3) = 148
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This closes pvtechnotes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral65() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 14245
            traceData(3) = 14
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the page view at index 4, matching tabTechNotes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPvtechnotes() As RadPageView
            Dim ctrl As New RadPageView()
            pvtechnotes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(103915)
            Dim child1 As LiteralControl = BuildLiteral64()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As TextBox = BuildEdTechNotes()
            parser.AddParsedSubObject(child2)
            Dim child3 As LiteralControl = BuildLiteral65()
            parser.AddParsedSubObject(child3)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 14026
            traceData(3) = 255
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the literal between pvtechnotes and pvcontactnotes inside mp.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral66() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 14281
            traceData(3) = 14
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This opens pvcontactnotes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral67() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(49282))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 14351
            traceData(3) = 18
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the contact notes textarea. Its ID key, 100608, sits with the older address
        ''' keys rather than with the other notes boxes, and nothing here depends on that.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildEdContactNotes() As TextBox
            Dim ctrl As New TextBox()
            edContactNotes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(100608)
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.EnableViewState = False
            ctrl.Rows = 20
            ctrl.TextMode = TextBoxMode.MultiLine
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 14369
            traceData(3) = 151
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This closes pvcontactnotes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral68() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(45723))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 14520
            traceData(3) = 14
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the page view at index 5, the last one. It matches tabContactNotes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildPvcontactnotes() As RadPageView
            Dim ctrl As New RadPageView()
            pvcontactnotes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(99392)
            Dim child1 As LiteralControl = BuildLiteral67()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As TextBox = BuildEdContactNotes()
            parser.AddParsedSubObject(child2)
            Dim child3 As LiteralControl = BuildLiteral68()
            parser.AddParsedSubObject(child3)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 14295
            traceData(3) = 261
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the last child of mp, after pvcontactnotes. Key 100637 is used only here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral69() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(100637))
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 14556
            traceData(3) = 30
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' Page views are added in the same order as the tabs in BuildTsTabs, with literals between
        ''' them. Keep the two orders aligned so each index matches in both controls.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildMp() As RadMultiPage
            ' This builds the multipage that holds the six page views. It is added at the top
            ' level of the content right after the tab strip.
            Dim ctrl As New RadMultiPage()
            ' The multipage keeps view state as well, so the selected page view stays in step with
            ' the tab strip across postbacks.
            mp = ctrl
            ' As a top-level child of the content, mp gets TemplateControl = Me. The page views
            ' inside it do not.
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(99426)
            ' This must stay equal to ts.SelectedIndex in BuildTs. Page views are counted in the
            ' order BuildMp adds them (postal 0, physical 1, notes 2, popnotes 3, technotes 4,
            ' contactnotes 5), so 2 opens pvnotes.
            ctrl.SelectedIndex = 2
            ' The first child is a literal, so the page views sit at odd positions in the child
            ' list. Only the page views themselves are counted for SelectedIndex.
            Dim child1 As LiteralControl = BuildLiteral39()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(child1)
            Dim child2 As RadPageView = BuildPvpostal()
            parser.AddParsedSubObject(child2)
            Dim child3 As LiteralControl = BuildLiteral48()
            parser.AddParsedSubObject(child3)
            Dim child4 As RadPageView = BuildPvphysical()
            parser.AddParsedSubObject(child4)
            Dim child5 As LiteralControl = BuildLiteral57()
            parser.AddParsedSubObject(child5)
            Dim child6 As RadPageView = BuildPvnotes()
            parser.AddParsedSubObject(child6)
            Dim child7 As LiteralControl = BuildLiteral60()
            parser.AddParsedSubObject(child7)
            Dim child8 As RadPageView = BuildPvpopnotes()
            parser.AddParsedSubObject(child8)
            Dim child9 As LiteralControl = BuildLiteral63()
            parser.AddParsedSubObject(child9)
            Dim child10 As RadPageView = BuildPvtechnotes()
            parser.AddParsedSubObject(child10)
            Dim child11 As LiteralControl = BuildLiteral66()
            parser.AddParsedSubObject(child11)
            Dim child12 As RadPageView = BuildPvcontactnotes()
            parser.AddParsedSubObject(child12)
            Dim child13 As LiteralControl = BuildLiteral69()
            parser.AddParsedSubObject(child13)
            ' The multipage's trace call comes after every page view and all of their children
            ' have made theirs.
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 8813
            traceData(3) = 5796
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This top-level literal sits between mp and rt1. Key 44249 is used only here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral70() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(44249))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 14609
            traceData(3) = 18
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the shared time view, added at the top level of the content rather than
        ''' inside any div or page view.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildRt1() As RadTimeView
            ' rt1's ID key is the SharedTimeViewID of dtContractExpires.
            Dim ctrl As New RadTimeView()
            rt1 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(85930)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 14627
            traceData(3) = 47
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This top-level literal sits between rt1 and rc1. It has the same key as BuildLiteral3.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral71() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(23893))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 14674
            traceData(3) = 6
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds the shared calendar, the second-to-last top-level child. Like rt1, it is
        ''' added after the picker that refers to it.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildRc1() As RadCalendar
            ' rc1's ID key is the SharedCalendarID of dtContractExpires.
            Dim ctrl As New RadCalendar()
            rc1 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = StringTable.Lookup(85923)
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 14680
            traceData(3) = 47
            traceData(4) = False
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the last top-level child of the content. Key 103986 is used only here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral72() As LiteralControl
            Dim ctrl As New LiteralControl(StringTable.Lookup(103986))
            ctrl.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(2) = 14727
            traceData(3) = 14
            traceData(4) = True
            Me.PageInspectorSetTraceData(traceData)
            Return ctrl
        End Function

        ''' <summary>
        ''' This builds everything shown in the content placeholder. The order of adding is the
        ''' render order: the error block, the first field block, the second field block, the custom
        ''' fields, the tab strip, the multipage, and then the shared time view and calendar. rt1
        ''' and rc1 sit outside both divs and the multipage, so the single pair serves the contract
        ''' expiry picker.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildContent(container As Control)
            ' container is the control the master passes in when it instantiates the template.
            ' This method only adds to it, so nothing is returned.
            Dim child1 As LiteralControl = Me.BuildLiteral1()
            ' The same parser reference is reused for all 18 top-level children. Each one is added
            ' right after it is built.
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
            Dim child7 As LiteralControl = BuildLiteral33()
            parser.AddParsedSubObject(child7)
            Dim child8 As HtmlGenericControl = BuildCustomFields()
            parser.AddParsedSubObject(child8)
            Dim child9 As LiteralControl = BuildLiteral36()
            parser.AddParsedSubObject(child9)
            Dim child10 As LiteralControl = BuildLiteral37()
            parser.AddParsedSubObject(child10)
            Dim child11 As RadTabStrip = BuildTs()
            parser.AddParsedSubObject(child11)
            Dim child12 As LiteralControl = BuildLiteral38()
            parser.AddParsedSubObject(child12)
            Dim child13 As RadMultiPage = BuildMp()
            parser.AddParsedSubObject(child13)
            Dim child14 As LiteralControl = BuildLiteral70()
            parser.AddParsedSubObject(child14)
            ' Built here at the top level of the content, not inside divC2 where the picker that
            ' refers to it lives.
            Dim child15 As RadTimeView = BuildRt1()
            parser.AddParsedSubObject(child15)
            Dim child16 As LiteralControl = BuildLiteral71()
            parser.AddParsedSubObject(child16)
            Dim child17 As RadCalendar = BuildRc1()
            parser.AddParsedSubObject(child17)
            Dim child18 As LiteralControl = BuildLiteral72()
            parser.AddParsedSubObject(child18)
        End Sub

        ''' <summary>
        ''' page is always Me here, because FrameworkInitialize passes itself. The parameter and Me
        ''' therefore refer to the same object.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildPage(page As clientedit_aspx)
            ' This is set during FrameworkInitialize, which runs before PreInit, so the master is
            ' chosen before any page event code runs. Code that changes the master must do so no
            ' later than PreInit.
            page.MasterPageFile = StringTable.Lookup(52694)
            ' The title starts empty at build time. Anything set later in the request replaces it.
            page.Title = ""
            ' With event validation off, ASP.NET does not compare posted values and postback
            ' arguments against what the page registered during rendering.
            page.EnableEventValidation = False
            ' This runs before the content template is registered and before any control is built.
            ' A culture set in InitializeCulture is therefore already in effect when controls read
            ' culture-dependent values such as dates.
            Me.InitializeCulture()
            ' BuildContent is not run here. It is wrapped in a template, and the master page
            ' instantiates that template into the placeholder named by this key later in the
            ' request. Until that happens, every control field assigned in the Build functions is
            ' still Nothing, so code in ClientEdit must not touch edName, cbRegion or any other
            ' control before the master has been applied. The key must equal the ID of a
            ' ContentPlaceHolder in the master file, or the page fails when the master looks for
            ' its content.
            Me.AddContentTemplate(StringTable.Lookup(51967), CType(New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.BuildContent)), ITemplate))
            ' page is cast to IParserAccessor so that the literal below is added the same way the
            ' Build functions add children.
            Dim parser As IParserAccessor = page
            ' This literal goes straight into the page's own control collection, outside the
            ' content template that the master page places.
            parser.AddParsedSubObject(New LiteralControl(StringTable.Lookup(2401)))
        End Sub

        ''' <summary>
        ''' ASP.NET calls this once per page instance, from inside ProcessRequest, before any page
        ''' event such as PreInit.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialization runs first, so the page's own setup is in place before
            ' BuildPage sets the master file and adds controls.
            MyBase.FrameworkInitialize()
            ' BuildPage must run after the base initialization and before file dependencies are
            ' added. It sets the master file, which can only change before PreInit.
            Me.BuildPage(Me)
            ' fileDependencies is the shared value prepared in the constructor, so every request
            ' registers the same four files.
            Me.AddWrappedFileDependencies(fileDependencies)
        End Sub

        ''' <summary>
        ''' The constant is tied to this class's control tree. Changing it makes view state rendered
        ''' before the change fail to load.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' This is a constant returned to ASP.NET as this page type's hash. It takes part in
            ' view state checking, so it must stay the same for view state rendered by this class
            ' to load back on postback.
            Return -1151862619
        End Function

        ''' <summary>
        ''' This is the entry point the ASP.NET pipeline calls for each request to this page. It is
        ''' marked DebuggerNonUserCode like every other member here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            ' This only forwards. The whole page lifecycle, including building the tree through
            ' FrameworkInitialize, starts in the base call.
            MyBase.ProcessRequest(context)
        End Sub

    End Class
End Namespace
