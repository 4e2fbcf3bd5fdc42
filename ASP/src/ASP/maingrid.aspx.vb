Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
    ''' <summary>
    ''' Builds the page's control tree entirely in code. FrameworkInitialize calls BuildControlTree,
    ''' which calls one Build method per control, and each of those calls the builders for its own
    ''' children before returning. The finished controls are attached with AddParsedSubObject in
    ''' output order. Each builder also stores its control in the matching page field, wires event
    ''' handlers and hands a five-slot array to SetTraceData. The shared fields are filled by the
    ''' first instance, and every request reuses them.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class maingrid_aspx
        Inherits maingrid
        Implements System.Web.IHttpHandler

        ''' <summary>
        ''' Guards the one-time fill of stringResource and fileDependencies in the constructor. It
        ''' is set to True only after both fields have been assigned.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Holds the object returned by ReadStringResource. FrameworkInitialize passes it to
        ''' SetStringResourcePointer with offset 0 on every instance, so each offset given to
        ''' WriteUTF8ResourceString counts from the start of this resource.
        ''' </summary>
        Private Shared stringResource As Object
        ''' <summary>
        ''' Holds the wrapped form of the two-path list built in the constructor.
        ''' FrameworkInitialize passes it to AddWrappedFileDependencies on every request without
        ''' rebuilding it.
        ''' </summary>
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' The same argument is the first entry of the dependency list below, so the page's own
            ' path is one of the two dependencies.
            Me.AppRelativeVirtualPath = Global.A.M.A(116830)
            ' The first instance in the AppDomain fills these shared fields, and all later
            ' instances reuse them. Only the virtual path and the script timeout are set per
            ' instance.
            If Not initialized Then
                ' ReadStringResource runs once per AppDomain. All instances then share the same
                ' resource object, which nothing in this class writes to afterwards.
                stringResource = Me.ReadStringResource()
                ' Declaring the upper bound as 1 gives two slots, indices 0 and 1, which is
                ' exactly the two paths assigned next.
                Dim dependencies(1) As String
                dependencies(0) = Global.A.M.A(116830)
                dependencies(1) = Global.A.M.A(116861)
                ' GetWrappedFileDependencies turns the plain string array into the object
                ' AddWrappedFileDependencies takes later. The wrapping happens here once, not on
                ' each request.
                fileDependencies = GetWrappedFileDependencies(dependencies)
                ' The flag is set only after both shared fields have values, so a later instance
                ' that sees True finds them filled.
                initialized = True
            End If
            ' ScriptTimeout is in seconds: 30,000,000 s / 86,400 is about 347 days. ASP.NET
            ' applies it only when debug compilation is off.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' These are resolved once per AppDomain. Each is Nothing when the type cannot be loaded,
        ''' and SetTraceData, BeginRenderTracing and EndRenderTracing then do nothing.
        ''' </summary>
        Private Shared setTraceDataMethod As MethodInfo = GetPageInspectorMethod(Global.A.M.A(25258))
        ''' <summary>
        ''' Begin and End are looked up separately. The render methods call them in pairs around
        ''' each write, and each call checks its own field, so one can be Nothing while the other is
        ''' not.
        ''' </summary>
        Private Shared beginRenderTracingMethod As MethodInfo = GetPageInspectorMethod(Global.A.M.A(50502))
        Private Shared endRenderTracingMethod As MethodInfo = GetPageInspectorMethod(Global.A.M.A(50539))

        ''' <summary>
        ''' DebuggerNonUserCode lets the debugger step over this builder and the others like it that
        ''' carry the attribute. BuildLiteral1 creates the markup that is added first to the page,
        ''' ahead of the head element.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLiteral1() As LiteralControl
            ' A LiteralControl writes its text exactly as given, with no HTML encoding, so the
            ' argument must already be valid markup.
            Dim literal As New LiteralControl(Global.A.M.A(23137))
            ' Index 1 stays Nothing. The array keeps five slots because it becomes the full
            ' argument list of the invoked method.
            Dim traceData(4) As Object
            ' Slot 0 is the control being traced. Slots 2 and 3 hold two integers, and slot 4 is a
            ' flag. The same five-slot layout appears in every builder of this class.
            traceData(0) = literal
            ' The two integers chain between siblings: 247 + 170 = 417, which is the slot 2 value
            ' BuildHead uses for the next child of the page.
            traceData(2) = 247
            traceData(3) = 170
            ' Slot 4 is True for every LiteralControl in this class and False for every other
            ' control.
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        ''' <summary>
        ''' The three shared field initializers each call this method, so the type lookup runs three
        ''' times, each time with the same type name. Only the method name differs.
        ''' </summary>
        Private Shared Function GetPageInspectorMethod(methodName As String) As MethodInfo
            ' throwOnError is False, so a missing type yields Nothing instead of an exception. The
            ' name match is case-sensitive.
            Dim inspectorType As Type = Type.GetType(Global.A.M.A(23479), False, False)
            If inspectorType IsNot Nothing Then
                ' GetMethod with just a name searches public methods only, so a non-public method
                ' of that name is not found and the result is Nothing.
                Return inspectorType.GetMethod(methodName)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Called once per built control, after that control's children have been built. When the
        ''' lookup found no method, the call does nothing and the array is simply discarded.
        ''' </summary>
        Private Sub SetTraceData(args As Object())
            If setTraceDataMethod IsNot Nothing Then
                ' It is invoked with no target, so the method found must be Shared. args is passed
                ' unchanged as its whole parameter list.
                setTraceDataMethod.Invoke(Nothing, args)
            End If
        End Sub

        ''' <summary>
        ''' Receives the five-slot array built in the render methods: the writer, the same argument
        ''' each time, two integers and a flag. It does nothing when the method was not found.
        ''' </summary>
        Private Sub BeginRenderTracing(args As Object())
            If beginRenderTracingMethod IsNot Nothing Then
                beginRenderTracingMethod.Invoke(Nothing, args)
            End If
        End Sub

        ''' <summary>
        ''' Takes a one-slot array holding only the writer. Each call closes the span opened by the
        ''' BeginRenderTracing call just before it.
        ''' </summary>
        Private Sub EndRenderTracing(args As Object())
            If endRenderTracingMethod IsNot Nothing Then
                endRenderTracingMethod.Invoke(Nothing, args)
            End If
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildLiteral2() As LiteralControl
            ' This literal becomes the only child of the title element. Its values, 451 and 13,
            ' fall inside the title's own range, which runs from 444 to 444 + 28 = 472.
            Dim literal As New LiteralControl(Global.A.M.A(39357))
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 451
            traceData(3) = 13
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlTitle
            Dim title As New HtmlTitle()
            ' The child is built before the title's own trace data is sent. Across the tree,
            ' SetTraceData is therefore called for children before their parent.
            Dim literal As LiteralControl = BuildLiteral2()
            Dim parser As IParserAccessor = title
            ' HtmlTitle renders its child controls inside the title element, so this literal
            ' supplies the page title text.
            parser.AddParsedSubObject(literal)
            Dim traceData(4) As Object
            traceData(0) = title
            traceData(2) = 444
            traceData(3) = 28
            traceData(4) = False
            ' The title is traced only after its literal has been traced, which matches the
            ' child-first order used by every other builder.
            Me.SetTraceData(traceData)
            Return title
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral3() As LiteralControl
            ' This literal follows the title inside the head. At 472 it starts exactly where the
            ' title ends.
            Dim literal As New LiteralControl(Global.A.M.A(109295))
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 472
            traceData(3) = 119
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHead() As HtmlHead
            ' The HtmlHead constructor takes the tag name to render, here given as an argument
            ' rather than using the default.
            Dim head As New HtmlHead(Global.A.M.A(23855))
            Dim title As HtmlTitle = BuildTitle()
            Dim parser As IParserAccessor = head
            ' The title is added before the trailing literal, so it renders first inside the head.
            parser.AddParsedSubObject(title)
            Dim literal As LiteralControl = BuildLiteral3()
            parser.AddParsedSubObject(literal)
            Dim traceData(4) As Object
            traceData(0) = head
            ' The head spans 417 to 417 + 181 = 598, and 598 is the value BuildLiteral4 uses next.
            traceData(2) = 417
            traceData(3) = 181
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral4() As LiteralControl
            ' This literal renders between the closing head markup and the form. At 598 + 14 = 612
            ' it ends where the form's range begins.
            Dim literal As New LiteralControl(Global.A.M.A(23864))
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 598
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral5() As LiteralControl
            ' This is the first child of the form. At 644 + 6 = 650 it ends where the code block
            ' starts.
            Dim literal As New LiteralControl(Global.A.M.A(23893))
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 644
            traceData(3) = 6
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRadCodeBlock1() As RadCodeBlock
            ' The code block gets no parsed children. Its entire output comes from the render
            ' delegate set below.
            Dim codeBlock As New RadCodeBlock()
            ' The field is assigned before the ID and render delegate are set, so the page field
            ' and the tree hold one instance.
            RadCodeBlock1 = codeBlock
            codeBlock.ID = Global.A.M.A(109535)
            ' With a render method delegate set, the control's child rendering calls
            ' RenderRadCodeBlock1 with the writer and the control itself, instead of rendering a
            ' Controls collection.
            codeBlock.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderRadCodeBlock1))
            Dim traceData(4) As Object
            traceData(0) = codeBlock
            traceData(2) = 650
            ' The block covers 650 to 650 + 4414 = 5064, and 5064 is where BuildLiteral6 begins.
            ' Every write in RenderRadCodeBlock1 falls between these two values.
            traceData(3) = 4414
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return codeBlock
        End Function

        ''' <summary>
        ''' Runs at render time, not while the tree is built. BuildForm1 creates RadAjaxManager1,
        ''' RadMenu1 and ctx after this code block, so their ClientID reads below work only because
        ''' rendering comes later. Moving these writes into BuildRadCodeBlock1 would read fields
        ''' that are still Nothing.
        ''' </summary>
        Private Sub RenderRadCodeBlock1(output As HtmlTextWriter, container As Control)
            Dim begin1(4) As Object
            begin1(0) = output
            begin1(1) = Global.A.M.A(109562)
            begin1(2) = 706
            ' Spans in this method chain end to end: 706 + 1091 = 1797 starts the next span, 1797
            ' + 31 = 1828, 1828 + 180 = 2008, and so on up to 3659 + 1382 = 5041.
            begin1(3) = 1091
            begin1(4) = True
            Me.BeginRenderTracing(begin1)
            ' WriteUTF8ResourceString copies a slice of the page's string resource, here 1091
            ' bytes from offset 1541. It depends on SetStringResourcePointer having run in
            ' FrameworkInitialize before rendering.
            Me.WriteUTF8ResourceString(output, 1541, 1091, True)
            Dim end1(0) As Object
            end1(0) = output
            ' A fresh one-slot array is built for each End call. Only the writer is passed, so the
            ' span being closed is identified by call order alone.
            EndRenderTracing(end1)
            Dim begin2(4) As Object
            begin2(0) = output
            begin2(1) = Global.A.M.A(109562)
            begin2(2) = 1797
            begin2(3) = 31
            ' Slot 4 is False for writes of computed values such as ClientID, and True for fixed
            ' markup written from the resource or from an argument.
            begin2(4) = False
            Me.BeginRenderTracing(begin2)
            ' Writing ClientID rather than a fixed ID keeps the script pointing at the manager
            ' even when a naming container prefixes its ID.
            output.Write(RadAjaxManager1.ClientID)
            Dim end2(0) As Object
            end2(0) = output
            EndRenderTracing(end2)
            Dim begin3(4) As Object
            begin3(0) = output
            begin3(1) = Global.A.M.A(109562)
            begin3(2) = 1828
            begin3(3) = 180
            begin3(4) = True
            Me.BeginRenderTracing(begin3)
            ' A short fixed piece between two ClientID values is written directly from an argument
            ' rather than from the string resource.
            output.Write(Global.A.M.A(109599))
            Dim end3(0) As Object
            end3(0) = output
            EndRenderTracing(end3)
            Dim begin4(4) As Object
            begin4(0) = output
            begin4(1) = Global.A.M.A(109562)
            begin4(2) = 2008
            begin4(3) = 24
            begin4(4) = False
            Me.BeginRenderTracing(begin4)
            ' RadMenu1 is the context menu built in BuildRadMenu1. Its field is only filled once
            ' BuildForm1 has called that builder, which happens well before rendering.
            output.Write(RadMenu1.ClientID)
            Dim end4(0) As Object
            end4(0) = output
            EndRenderTracing(end4)
            Dim begin5(4) As Object
            begin5(0) = output
            begin5(1) = Global.A.M.A(109562)
            begin5(2) = 2032
            begin5(3) = 1609
            begin5(4) = True
            Me.BeginRenderTracing(begin5)
            ' This second slice starts at 2632, which is exactly 1541 + 1091, the end of the first
            ' slice.
            Me.WriteUTF8ResourceString(output, 2632, 1609, True)
            Dim end5(0) As Object
            end5(0) = output
            EndRenderTracing(end5)
            Dim begin6(4) As Object
            begin6(0) = output
            begin6(1) = Global.A.M.A(109562)
            begin6(2) = 3641
            begin6(3) = 18
            begin6(4) = False
            Me.BeginRenderTracing(begin6)
            ' ctx is assigned in BuildCtx. Like RadMenu1, it must already exist when this line
            ' runs, or the read of ClientID fails.
            output.Write(ctx.ClientID)
            Dim end6(0) As Object
            end6(0) = output
            EndRenderTracing(end6)
            Dim begin7(4) As Object
            begin7(0) = output
            begin7(1) = Global.A.M.A(109562)
            begin7(2) = 3659
            begin7(3) = 1382
            begin7(4) = True
            Me.BeginRenderTracing(begin7)
            ' This last slice starts at 2632 + 1609 = 4241 and ends at 4241 + 1382 = 5623.
            Me.WriteUTF8ResourceString(output, 4241, 1382, True)
            Dim end7(0) As Object
            end7(0) = output
            EndRenderTracing(end7)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildLiteral6() As LiteralControl
            ' This literal follows the code block inside the form. At 5064 + 161 = 5225 it ends
            ' where the hidden input starts.
            Dim literal As New LiteralControl(Global.A.M.A(109961))
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 5064
            traceData(3) = 161
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildCtxRowOpts() As HtmlInputHidden
            Dim hidden As New HtmlInputHidden()
            ' The field is kept in ctxRowOpts so server code can read the value the browser posts
            ' in it.
            ctxRowOpts = hidden
            ' IAttributeAccessor.SetAttribute adds an attribute that is rendered as given, without
            ' going through a typed property.
            DirectCast(hidden, IAttributeAccessor).SetAttribute(Global.A.M.A(38600), Global.A.M.A(49563))
            hidden.ID = Global.A.M.A(110285)
            ' Name is given the same argument as ID, so the control uses one identifier for both.
            hidden.Name = Global.A.M.A(110285)
            Dim traceData(4) As Object
            traceData(0) = hidden
            traceData(2) = 5225
            traceData(3) = 72
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return hidden
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral7() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(110306))
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 5297
            traceData(3) = 45
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRsm() As RadScriptManager
            Dim scriptManager As New RadScriptManager()
            ' Stored in rsm before its ID is set, so the field and the tree hold the same
            ' instance. The builder sets nothing on it beyond the ID.
            rsm = scriptManager
            scriptManager.ID = Global.A.M.A(23906)
            Dim traceData(4) As Object
            traceData(0) = scriptManager
            traceData(2) = 5342
            traceData(3) = 83
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return scriptManager
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral8() As LiteralControl
            ' This literal sits between the script manager and the ajax manager. At 5425 + 24 =
            ' 5449 it ends where the ajax manager's range starts.
            Dim literal As New LiteralControl(Global.A.M.A(110397))
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 5425
            traceData(3) = 24
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildGridUpdatedControl() As AjaxUpdatedControl
            Dim updated As New AjaxUpdatedControl()
            ' This matches the grid's ID in BuildGrid, and the panel ID matches ajload's ID in
            ' BuildAjload. Changing one argument without the other leaves the grid out of the
            ' partial update.
            updated.ControlID = Global.A.M.A(46366)
            updated.LoadingPanelID = Global.A.M.A(54219)
            Return updated
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMenuUpdatedControl() As AjaxUpdatedControl
            Dim updated As New AjaxUpdatedControl()
            ' No LoadingPanelID is set, so this entry falls back to the manager's
            ' DefaultLoadingPanelID.
            updated.ControlID = Global.A.M.A(2384)
            Return updated
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildManagerUpdatedControls(controls As AjaxUpdatedControlsCollection)
            ' The grid entry is added first and the menu entry second. Each call creates new
            ' AjaxUpdatedControl objects, so this setting shares no instances with the menu
            ' setting.
            Dim gridUpdated As AjaxUpdatedControl = BuildGridUpdatedControl()
            controls.Add(gridUpdated)
            Dim menuUpdated As AjaxUpdatedControl = BuildMenuUpdatedControl()
            controls.Add(menuUpdated)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildManagerAjaxSetting() As AjaxSetting
            Dim setting As New AjaxSetting()
            ' The same argument sets RadAjaxManager1's ID, so this setting covers requests the
            ' manager raises itself. Each one refreshes the grid (showing ajload) and RadMenu1.
            setting.AjaxControlID = Global.A.M.A(85937)
            ' UpdatedControls is filled in place through the collection passed in, not by
            ' replacing the property.
            Me.BuildManagerUpdatedControls(setting.UpdatedControls)
            Return setting
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFilterUpdatedControl() As AjaxUpdatedControl
            Dim updated As New AjaxUpdatedControl()
            ' This matches the filter drop-down's ID. That list exists only inside mnuFilter's
            ' template.
            updated.ControlID = Global.A.M.A(105211)
            Return updated
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildGridUpdatedControl2() As AjaxUpdatedControl
            Dim updated As New AjaxUpdatedControl()
            ' The arguments are the same as in BuildGridUpdatedControl, but this is a separate
            ' object added to the menu setting's collection.
            updated.ControlID = Global.A.M.A(46366)
            updated.LoadingPanelID = Global.A.M.A(54219)
            Return updated
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMenuUpdatedControl2() As AjaxUpdatedControl
            Dim updated As New AjaxUpdatedControl()
            ' A separate instance of the RadMenu1 entry. A RadMenu1 request refreshes the menu's
            ' own markup as well as the grid.
            updated.ControlID = Global.A.M.A(2384)
            Return updated
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildMenuUpdatedControls(controls As AjaxUpdatedControlsCollection)
            ' The menu setting lists three targets: the filter list, then the grid, then RadMenu1.
            ' The manager setting lists only the last two.
            Dim filterUpdated As AjaxUpdatedControl = BuildFilterUpdatedControl()
            controls.Add(filterUpdated)
            Dim gridUpdated As AjaxUpdatedControl = BuildGridUpdatedControl2()
            controls.Add(gridUpdated)
            Dim menuUpdated As AjaxUpdatedControl = BuildMenuUpdatedControl2()
            controls.Add(menuUpdated)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildMenuAjaxSetting() As AjaxSetting
            Dim setting As New AjaxSetting()
            ' This matches RadMenu1's ID, so clicks on that context menu refresh the filter list,
            ' the grid and the menu itself without a full page postback.
            setting.AjaxControlID = Global.A.M.A(2384)
            BuildMenuUpdatedControls(setting.UpdatedControls)
            Return setting
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildAjaxSettings(settings As AjaxSettingsCollection)
            ' Two settings are added: the manager's own requests first, then RadMenu1's clicks.
            ' Each one refreshes the grid and RadMenu1, and only the second also refreshes the
            ' filter list.
            Dim managerSetting As AjaxSetting = BuildManagerAjaxSetting()
            settings.Add(managerSetting)
            Dim menuSetting As AjaxSetting = BuildMenuAjaxSetting()
            settings.Add(menuSetting)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildAjaxClientEvents(clientEvents As AjaxClientEvents)
            ' The script named here runs in the browser before each request of this manager. It
            ' sees the request before it is sent and can cancel it.
            clientEvents.OnRequestStart = Global.A.M.A(110446)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildRadAjaxManager1() As RadAjaxManager
            Dim manager As New RadAjaxManager()
            ' Stored in RadAjaxManager1 before anything else is set. RenderRadCodeBlock1 later
            ' reads its ClientID through this field.
            RadAjaxManager1 = manager
            ' The theme is applied before the properties below, so values set here override the
            ' page's style sheet theme.
            manager.ApplyStyleSheetSkin(Me)
            ' This argument matches the AjaxControlID in BuildManagerAjaxSetting. If the two
            ' differ, the manager's own requests update nothing.
            manager.ID = Global.A.M.A(85937)
            ' This panel is shown for updated controls that name no loading panel of their own,
            ' such as the menu entries above.
            manager.DefaultLoadingPanelID = Global.A.M.A(54219)
            ' Settings and client events are filled before the server handler is attached, and the
            ' control is added to the form only after this builder returns.
            Me.BuildAjaxSettings(manager.AjaxSettings)
            Me.BuildAjaxClientEvents(manager.ClientEvents)
            ' The handler runs on the server for ajax requests raised through this manager from
            ' script.
            AddHandler manager.AjaxRequest, AddressOf RadAjaxManager1_AjaxRequest
            Dim traceData(4) As Object
            traceData(0) = manager
            traceData(2) = 5449
            traceData(3) = 1067
            ' The manager spans 5449 to 5449 + 1067 = 6516, which is where BuildLiteral9 starts.
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return manager
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral9() As LiteralControl
            ' A short literal between the ajax manager and the loading panel. At 6516 + 14 = 6530
            ' it ends where the panel starts.
            Dim literal As New LiteralControl(Global.A.M.A(110471))
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 6516
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildAjload() As RadAjaxLoadingPanel
            Dim loadingPanel As New RadAjaxLoadingPanel()
            ' The panel is stored in ajload. Its ID is the argument that every LoadingPanelID and
            ' DefaultLoadingPanelID in this class refers to.
            ajload = loadingPanel
            loadingPanel.ApplyStyleSheetSkin(Me)
            loadingPanel.ID = Global.A.M.A(54219)
            ' The panel is 75 by 75 pixels. A Transparency of 25 leaves it 75% opaque.
            loadingPanel.Height = New Unit(75.0R, UnitType.Pixel)
            loadingPanel.Width = New Unit(75.0R, UnitType.Pixel)
            loadingPanel.Transparency = 25
            ' The panel's inner content comes entirely from RenderAjload: fixed markup, then an
            ' image URL, then more fixed markup.
            loadingPanel.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderAjload))
            Dim traceData(4) As Object
            traceData(0) = loadingPanel
            traceData(2) = 6530
            traceData(3) = 350
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return loadingPanel
        End Function

        ''' <summary>
        ''' Writes the loading panel's content at render time. Its three spans chain 6648 + 45 =
        ''' 6693, 6693 + 99 = 6792, and 6792 + 58 = 6850, all inside the panel's range of 6530 to
        ''' 6880.
        ''' </summary>
        Private Sub RenderAjload(output As HtmlTextWriter, container As Control)
            Dim begin1(4) As Object
            begin1(0) = output
            begin1(1) = Global.A.M.A(109562)
            begin1(2) = 6648
            begin1(3) = 45
            begin1(4) = True
            Me.BeginRenderTracing(begin1)
            ' The opening markup is written straight from an argument, not from the string
            ' resource as in RenderRadCodeBlock1.
            output.Write(Global.A.M.A(110500))
            Dim end1(0) As Object
            end1(0) = output
            EndRenderTracing(end1)
            Dim begin2(4) As Object
            begin2(0) = output
            begin2(1) = Global.A.M.A(109562)
            begin2(2) = 6693
            begin2(3) = 99
            begin2(4) = False
            Me.BeginRenderTracing(begin2)
            ' The image URL points to an embedded resource of the Telerik assembly, not a file on
            ' disk.
            output.Write(RadAjaxLoadingPanel.GetWebResourceUrl(Me.Page, Global.A.M.A(110591)))
            Dim end2(0) As Object
            end2(0) = output
            EndRenderTracing(end2)
            Dim begin3(4) As Object
            begin3(0) = output
            begin3(1) = Global.A.M.A(109562)
            begin3(2) = 6792
            begin3(3) = 58
            begin3(4) = True
            Me.BeginRenderTracing(begin3)
            ' The closing markup follows the URL, so the URL is written between two fixed pieces.
            output.Write(Global.A.M.A(110682))
            Dim end3(0) As Object
            end3(0) = output
            EndRenderTracing(end3)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildLiteral10() As LiteralControl
            ' This literal comes before the main menu. At 6880 + 130 = 7010 it ends where tbMain
            ' starts.
            Dim literal As New LiteralControl(Global.A.M.A(110799))
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 6880
            traceData(3) = 130
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMnuMRU() As RadMenuItem
            Dim item As New RadMenuItem()
            ' Each menu item builder stores the item in its page field first and applies the skin
            ' next, so the values set after that override the theme.
            mnuMRU = item
            item.ApplyStyleSheetSkin(Me)
            ' Every top-level item sets an attribute with the same name argument and a different
            ' value argument, so that attribute tells the items apart in the rendered markup.
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(111061))
            item.Value = Global.A.M.A(106185)
            ' The item gets an image and a tooltip but no Text.
            item.ImageUrl = Global.A.M.A(111074)
            item.ToolTip = Global.A.M.A(111115)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 7213
            traceData(3) = 189
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMnuWiki() As RadMenuItem
            Dim item As New RadMenuItem()
            ' Same pattern as mnuMRU: field, skin, attribute, then Value, ImageUrl and ToolTip.
            mnuWiki = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(111144))
            item.Value = Global.A.M.A(106535)
            item.ImageUrl = Global.A.M.A(12515)
            item.ToolTip = Global.A.M.A(31261)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 7424
            traceData(3) = 191
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildPrint() As RadMenuItem
            Dim item As New RadMenuItem()
            ' The field for this item is named print. It is assigned here like every other item
            ' field.
            print = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(54599))
            item.Value = Global.A.M.A(25319)
            item.ImageUrl = Global.A.M.A(48831)
            item.ToolTip = Global.A.M.A(48876)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 7637
            traceData(3) = 194
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral11() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(44096))
            ' Each control created inside an item template sets TemplateControl to the page,
            ' because the template places it in the menu item's container rather than in the page
            ' itself.
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 7963
            traceData(3) = 30
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdSearchTextBox() As TextBox
            ' This text box is not kept in a page field. Server code reaches it only by looking it
            ' up inside mnuedsearch.
            Dim textBox As New TextBox()
            textBox.TemplateControl = Me
            ' The skin is applied after TemplateControl is set and before the ID, so the ID and
            ' Width below override the theme.
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = Global.A.M.A(75886)
            ' The search box is 120 pixels wide, wider than the 75-pixel box in RadMenuItem2's
            ' template.
            textBox.Width = New Unit(120.0R, UnitType.Pixel)
            Dim traceData(4) As Object
            traceData(0) = textBox
            traceData(2) = 7993
            traceData(3) = 70
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return textBox
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral12() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(44157))
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 8063
            traceData(3) = 26
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildEdSearchTemplate(container As Control)
            ' Controls are added in template order: opening markup, then the text box, then
            ' closing markup. These are new controls each time the template is instantiated.
            Dim literalBefore As LiteralControl = BuildLiteral11()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literalBefore)
            Dim textBox As TextBox = BuildEdSearchTextBox()
            parser.AddParsedSubObject(textBox)
            Dim literalAfter As LiteralControl = BuildLiteral12()
            parser.AddParsedSubObject(literalAfter)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildMnuEdSearch() As RadMenuItem
            Dim item As New RadMenuItem()
            mnuedsearch = item
            item.ApplyStyleSheetSkin(Me)
            ' The template is stored as a builder. BuildEdSearchTemplate runs only when the item
            ' instantiates its template, so the text box does not exist until then.
            item.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.BuildEdSearchTemplate))
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(111159))
            ' This item has no image and no tooltip; its template content is what it shows.
            item.Value = Global.A.M.A(105531)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 7853
            traceData(3) = 295
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMnuSearch() As RadMenuItem
            Dim item As New RadMenuItem()
            mnuSearch = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(111182))
            ' Like mnuMRU, this item has an image and a tooltip but no Text.
            item.ImageUrl = Global.A.M.A(75922)
            item.ToolTip = Global.A.M.A(111201)
            item.Value = Global.A.M.A(106057)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 8170
            traceData(3) = 209
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMnuNew() As RadMenuItem
            Dim item As New RadMenuItem()
            mnuNew = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(62494))
            ' Here Value is set after ImageUrl and before ToolTip. Setting the properties in a
            ' different order has no effect on the result.
            item.ImageUrl = Global.A.M.A(62507)
            item.Value = Global.A.M.A(59036)
            item.ToolTip = Global.A.M.A(62548)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 8401
            traceData(3) = 189
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMnuQuoteGenWO() As RadMenuItem
            Dim item As New RadMenuItem()
            mnuQuoteGenWO = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(111242))
            ' mnuQuoteGenWO and mnuPMGenWO take the same ImageUrl argument, so they show the same
            ' icon and differ only in tooltip, value and attribute value.
            item.ImageUrl = Global.A.M.A(111269)
            item.Value = Global.A.M.A(106095)
            item.ToolTip = Global.A.M.A(111338)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 8612
            traceData(3) = 248
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMnuPMGenWO() As RadMenuItem
            Dim item As New RadMenuItem()
            mnuPMGenWO = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(111435))
            item.ImageUrl = Global.A.M.A(111269)
            item.Value = Global.A.M.A(106116)
            item.ToolTip = Global.A.M.A(111456)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 8882
            traceData(3) = 258
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMnuImport() As RadMenuItem
            Dim item As New RadMenuItem()
            mnuImport = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(111586))
            ' The import item uses the same field, skin, attribute, image, tooltip and value
            ' pattern as the other icon items.
            item.ImageUrl = Global.A.M.A(111605)
            item.ToolTip = Global.A.M.A(111668)
            item.Value = Global.A.M.A(106070)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 9162
            traceData(3) = 223
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral13() As LiteralControl
            ' This is the same argument as BuildLiteral11. The limit, filter and RadMenuItem2
            ' templates open with the same markup as the search template.
            Dim literal As New LiteralControl(Global.A.M.A(44096))
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 9525
            traceData(3) = 30
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLimitDropDown() As DropDownList
            ' Like the search box, this list has no page field. It is found only inside mnuLimit.
            Dim dropDown As New DropDownList()
            dropDown.TemplateControl = Me
            dropDown.ApplyStyleSheetSkin(Me)
            ' The list is found only by this ID inside mnuLimit's template. No items are added to
            ' it in this builder.
            dropDown.ID = Global.A.M.A(105187)
            ' Changing the row limit posts back at once.
            dropDown.AutoPostBack = True
            Dim traceData(4) As Object
            traceData(0) = dropDown
            traceData(2) = 9555
            traceData(3) = 113
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return dropDown
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral14() As LiteralControl
            ' This is the same closing argument as BuildLiteral12. Of the four templates, only the
            ' filter template's closing literal differs.
            Dim literal As New LiteralControl(Global.A.M.A(44157))
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 9668
            traceData(3) = 26
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildLimitTemplate(container As Control)
            Dim literalBefore As LiteralControl = BuildLiteral13()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literalBefore)
            Dim dropDown As DropDownList = BuildLimitDropDown()
            parser.AddParsedSubObject(dropDown)
            Dim literalAfter As LiteralControl = BuildLiteral14()
            parser.AddParsedSubObject(literalAfter)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildMnuLimit() As RadMenuItem
            Dim item As New RadMenuItem()
            mnuLimit = item
            item.ApplyStyleSheetSkin(Me)
            ' The template builder is called each time mnuLimit instantiates its template, and
            ' each call creates a new drop-down list.
            item.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLimitTemplate))
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(111725))
            item.Value = Global.A.M.A(105176)
            ' The item is fixed at 150 pixels wide. No other top-level item in this menu sets a
            ' width.
            item.Width = New Unit(150.0R, UnitType.Pixel)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 9407
            traceData(3) = 346
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral15() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(44096))
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 9946
            traceData(3) = 30
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFilterDropDown() As DropDownList
            Dim dropDown As New DropDownList()
            dropDown.TemplateControl = Me
            dropDown.ApplyStyleSheetSkin(Me)
            ' This ID is the ControlID named in BuildFilterUpdatedControl. A RadMenu1 request
            ' refreshes the list through that name.
            dropDown.ID = Global.A.M.A(105211)
            ' There is no postback on change. The chosen filter reaches the server with the next
            ' postback and is kept across postbacks in view state.
            dropDown.AutoPostBack = False
            dropDown.EnableViewState = True
            ' True is also the default for EnableViewState. The list is 200 pixels wide, which is
            ' wider than mnuLimit's 150-pixel item.
            dropDown.Width = New Unit(200.0R, UnitType.Pixel)
            Dim traceData(4) As Object
            traceData(0) = dropDown
            traceData(2) = 9976
            traceData(3) = 188
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return dropDown
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral16() As LiteralControl
            ' This closing literal differs from the ones in the other templates, and at 54 it is
            ' longer than their 26.
            Dim literal As New LiteralControl(Global.A.M.A(111742))
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 10164
            traceData(3) = 54
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildFilterTemplate(container As Control)
            Dim literalBefore As LiteralControl = BuildLiteral15()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literalBefore)
            Dim dropDown As DropDownList = BuildFilterDropDown()
            parser.AddParsedSubObject(dropDown)
            Dim literalAfter As LiteralControl = BuildLiteral16()
            parser.AddParsedSubObject(literalAfter)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildMnuFilter() As RadMenuItem
            Dim item As New RadMenuItem()
            mnuFilter = item
            item.ApplyStyleSheetSkin(Me)
            ' The filter template wraps its list in BuildLiteral15 and BuildLiteral16, following
            ' the same three-part pattern as the other templates.
            item.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildFilterTemplate))
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(111851))
            item.Value = Global.A.M.A(105198)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 9840
            traceData(3) = 437
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMnuRefresh() As RadMenuItem
            Dim item As New RadMenuItem()
            mnuRefresh = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(45322))
            ' The refresh item uses the same icon, value and tooltip pattern as the earlier items.
            item.ImageUrl = Global.A.M.A(45343)
            item.Value = Global.A.M.A(45392)
            item.ToolTip = Global.A.M.A(45407)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 10364
            traceData(3) = 205
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral17() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(44096))
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 10700
            traceData(3) = 30
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRadMenuItem2TextBox() As TextBox
            Dim textBox As New TextBox()
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            ' Like the search box, this text box has no page field and is reached only through its
            ' ID inside RadMenuItem2's template.
            textBox.ID = Global.A.M.A(106734)
            textBox.Width = New Unit(75.0R, UnitType.Pixel)
            Dim traceData(4) As Object
            traceData(0) = textBox
            traceData(2) = 10730
            traceData(3) = 75
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return textBox
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral18() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(44157))
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 10805
            traceData(3) = 26
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildRadMenuItem2Template(container As Control)
            Dim literalBefore As LiteralControl = BuildLiteral17()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literalBefore)
            Dim textBox As TextBox = BuildRadMenuItem2TextBox()
            parser.AddParsedSubObject(textBox)
            Dim literalAfter As LiteralControl = BuildLiteral18()
            parser.AddParsedSubObject(literalAfter)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildRadMenuItem2() As RadMenuItem
            Dim item As New RadMenuItem()
            RadMenuItem2 = item
            item.ApplyStyleSheetSkin(Me)
            ' This is the fourth and last templated item, after mnuedsearch, mnuLimit and
            ' mnuFilter.
            item.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildRadMenuItem2Template))
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(48686))
            item.Value = Global.A.M.A(106721)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 10591
            traceData(3) = 299
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRadMenuItem3() As RadMenuItem
            Dim item As New RadMenuItem()
            RadMenuItem3 = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(48728))
            ' RadMenuItem3, RadMenuItem4 and RadMenuItem5 set an image and a value but no tooltip,
            ' unlike the earlier icon items.
            item.ImageUrl = Global.A.M.A(111870)
            item.Value = Global.A.M.A(106504)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 10912
            traceData(3) = 173
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRadMenuItem4() As RadMenuItem
            Dim item As New RadMenuItem()
            RadMenuItem4 = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(48768))
            item.ImageUrl = Global.A.M.A(111915)
            item.Value = Global.A.M.A(106519)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 11107
            traceData(3) = 171
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRadMenuItem5() As RadMenuItem
            Dim item As New RadMenuItem()
            RadMenuItem5 = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(51736))
            item.ImageUrl = Global.A.M.A(111960)
            item.Value = Global.A.M.A(106530)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 11300
            traceData(3) = 184
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRadMenuItem7() As RadMenuItem
            Dim item As New RadMenuItem()
            RadMenuItem7 = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(112037))
            item.Value = Global.A.M.A(112062)
            ' Submenu items set Text directly, so they render a visible label instead of depending
            ' on an icon.
            item.Text = Global.A.M.A(112079)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 11741
            traceData(3) = 133
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRadMenuItem8() As RadMenuItem
            Dim item As New RadMenuItem()
            RadMenuItem8 = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(70708))
            item.Value = Global.A.M.A(112118)
            item.Text = Global.A.M.A(112141)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 11904
            traceData(3) = 139
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRadMenuItem9() As RadMenuItem
            Dim item As New RadMenuItem()
            RadMenuItem9 = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(51629))
            item.Value = Global.A.M.A(112186)
            item.Text = Global.A.M.A(112217)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 12073
            traceData(3) = 147
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRadMenuItem10() As RadMenuItem
            Dim item As New RadMenuItem()
            RadMenuItem10 = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(51761))
            item.Value = Global.A.M.A(112270)
            item.Text = Global.A.M.A(112303)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 12250
            traceData(3) = 150
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRadMenuItem11() As RadMenuItem
            Dim item As New RadMenuItem()
            RadMenuItem11 = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(112358))
            item.Value = Global.A.M.A(112385)
            item.Text = Global.A.M.A(112410)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 12430
            traceData(3) = 142
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRadMenuItem12() As RadMenuItem
            Dim item As New RadMenuItem()
            RadMenuItem12 = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(112457))
            item.Value = Global.A.M.A(112484)
            item.Text = Global.A.M.A(47004)
            Dim traceData(4) As Object
            traceData(0) = item
            traceData(2) = 12602
            traceData(3) = 132
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildRadMenuItem6Items(items As RadMenuItemCollection)
            ' Submenu order is 7 through 12. Item 6 itself is built only after its children, so it
            ' is traced last.
            Dim item7 As RadMenuItem = BuildRadMenuItem7()
            items.Add(item7)
            Dim item8 As RadMenuItem = BuildRadMenuItem8()
            items.Add(item8)
            Dim item9 As RadMenuItem = BuildRadMenuItem9()
            items.Add(item9)
            Dim item10 As RadMenuItem = BuildRadMenuItem10()
            items.Add(item10)
            Dim item11 As RadMenuItem = BuildRadMenuItem11()
            items.Add(item11)
            Dim item12 As RadMenuItem = BuildRadMenuItem12()
            items.Add(item12)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildRadMenuItem6() As RadMenuItem
            Dim item As New RadMenuItem()
            RadMenuItem6 = item
            item.ApplyStyleSheetSkin(Me)
            DirectCast(item, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(45450))
            item.Value = Global.A.M.A(45475)
            item.ImageUrl = Global.A.M.A(45484)
            item.ToolTip = Global.A.M.A(45527)
            ' Submenu entries 7 to 12 carry fixed Text, unlike the top-level items, which rely on
            ' icon and tooltip.
            Me.BuildRadMenuItem6Items(item.Items)
            Dim traceData(4) As Object
            traceData(0) = item
            ' The parent spans 11527 to 11527 + 1285 = 12812. Its children fall inside that range,
            ' from 11741 up to 12602 + 132 = 12734.
            traceData(2) = 11527
            traceData(3) = 1285
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildTbMainItems(items As RadMenuItemCollection)
            ' Items appear in the order added here. Code that reaches tbMain.Items by index
            ' depends on this order.
            Dim mruItem As RadMenuItem = BuildMnuMRU()
            items.Add(mruItem)
            Dim wikiItem As RadMenuItem = BuildMnuWiki()
            items.Add(wikiItem)
            Dim printItem As RadMenuItem = BuildPrint()
            items.Add(printItem)
            Dim edSearchItem As RadMenuItem = BuildMnuEdSearch()
            items.Add(edSearchItem)
            Dim searchItem As RadMenuItem = BuildMnuSearch()
            items.Add(searchItem)
            Dim newItem As RadMenuItem = BuildMnuNew()
            items.Add(newItem)
            Dim quoteGenItem As RadMenuItem = BuildMnuQuoteGenWO()
            items.Add(quoteGenItem)
            Dim pmGenItem As RadMenuItem = BuildMnuPMGenWO()
            items.Add(pmGenItem)
            Dim importItem As RadMenuItem = BuildMnuImport()
            items.Add(importItem)
            ' Counting from zero, mnuLimit is index 9 and mnuFilter is index 10. The 17 items run
            ' from mnuMRU at 0 to RadMenuItem6 at 16.
            Dim limitItem As RadMenuItem = BuildMnuLimit()
            items.Add(limitItem)
            Dim filterItem As RadMenuItem = BuildMnuFilter()
            items.Add(filterItem)
            Dim refreshItem As RadMenuItem = BuildMnuRefresh()
            items.Add(refreshItem)
            Dim item2 As RadMenuItem = BuildRadMenuItem2()
            items.Add(item2)
            Dim item3 As RadMenuItem = BuildRadMenuItem3()
            items.Add(item3)
            Dim item4 As RadMenuItem = BuildRadMenuItem4()
            items.Add(item4)
            Dim item5 As RadMenuItem = BuildRadMenuItem5()
            items.Add(item5)
            Dim item6 As RadMenuItem = BuildRadMenuItem6()
            items.Add(item6)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildTbMain() As RadMenu
            Dim menu As New RadMenu()
            tbMain = menu
            menu.ApplyStyleSheetSkin(Me)
            ' The width is a percentage of the containing element, not a pixel size like the
            ' widths set on the items.
            menu.Width = New Unit(100.0R, UnitType.Percentage)
            menu.ID = Global.A.M.A(112499)
            ' The client handler runs before ItemClick reaches tbMain_ItemClick and can cancel the
            ' postback.
            menu.OnClientItemClicking = Global.A.M.A(51839)
            ' The items are added before the ItemClick handler is attached. Both steps finish
            ' before the menu enters the form.
            BuildTbMainItems(menu.Items)
            ' tbMain is not listed in the ajax settings, so its clicks post back the whole page.
            AddHandler menu.ItemClick, AddressOf tbMain_ItemClick
            Dim traceData(4) As Object
            traceData(0) = menu
            traceData(2) = 7010
            ' The menu spans 7010 to 7010 + 5860 = 12870, and 12870 is where BuildLiteral19
            ' starts.
            traceData(3) = 5860
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return menu
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral19() As LiteralControl
            ' This long literal sits between the main menu and the grid. At 12870 + 2038 = 14908
            ' it ends where the grid starts.
            Dim literal As New LiteralControl(Global.A.M.A(112512))
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 12870
            traceData(3) = 2038
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildMasterTableView(tableView As GridTableView)
            ' The grid does not request every field of the data source, only those its columns and
            ' keys use.
            tableView.RetrieveAllDataFields = False
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildGridSelecting(selecting As GridSelecting)
            ' Rows can be selected in the browser.
            selecting.AllowRowSelect = True
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildGridClientSettings(clientSettings As GridClientSettings)
            ' Client settings here only turn on row selection. No other client behaviour is set.
            Me.BuildGridSelecting(clientSettings.Selecting)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildGridItemStyle(itemStyle As GridTableItemStyle)
            ' Each data row is given this CSS class. Alternating rows get no class from this
            ' builder.
            itemStyle.CssClass = Global.A.M.A(116590)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildGrid() As RadGrid
            Dim radGrid As New RadGrid()
            Grid = radGrid
            radGrid.ApplyStyleSheetSkin(Me)
            ' This ID is the ControlID used in both grid entries of the ajax settings, so the grid
            ' is refreshed by both the manager and RadMenu1.
            radGrid.ID = Global.A.M.A(46366)
            ' No columns are declared here, so the grid shows only columns added in code.
            radGrid.AutoGenerateColumns = False
            Me.BuildMasterTableView(radGrid.MasterTableView)
            Me.BuildGridClientSettings(radGrid.ClientSettings)
            Me.BuildGridItemStyle(radGrid.ItemStyle)
            ' ItemCreated fires for every item, including items rebuilt from view state.
            ' ItemDataBound fires only when data is actually bound.
            AddHandler radGrid.ItemDataBound, AddressOf Grid_ItemDataBound
            ' The order of the two AddHandler calls has no effect. The grid raises ItemCreated
            ' before ItemDataBound for each item it binds.
            AddHandler radGrid.ItemCreated, AddressOf Grid_ItemCreated
            Dim traceData(4) As Object
            traceData(0) = radGrid
            traceData(2) = 14908
            traceData(3) = 493
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return radGrid
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral20() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(116605))
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 15401
            traceData(3) = 58
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRadMenu1() As RadContextMenu
            Dim contextMenu As New RadContextMenu()
            RadMenu1 = contextMenu
            contextMenu.ApplyStyleSheetSkin(Me)
            ' This ID is the AjaxControlID of the menu setting, and also the ControlID listed in
            ' both settings.
            contextMenu.ID = Global.A.M.A(2384)
            ' Both context menus and RadWindow1 take the same skin argument, so they change
            ' together.
            contextMenu.Skin = Global.A.M.A(53462)
            ' Because of the ajax setting, this handler runs during a partial request. Only the
            ' filter list, the grid and this menu are sent back.
            AddHandler contextMenu.ItemClick, AddressOf RadMenu1_ItemClick
            Dim traceData(4) As Object
            traceData(0) = contextMenu
            traceData(2) = 15459
            traceData(3) = 164
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return contextMenu
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral21() As LiteralControl
            ' A short literal between the two context menus. At 15623 + 21 = 15644 it ends where
            ' ctx starts.
            Dim literal As New LiteralControl(Global.A.M.A(116722))
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 15623
            traceData(3) = 21
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildCtx() As RadContextMenu
            Dim contextMenu As New RadContextMenu()
            ctx = contextMenu
            contextMenu.ApplyStyleSheetSkin(Me)
            ' No items are declared for either context menu in this class.
            contextMenu.ID = Global.A.M.A(116765)
            contextMenu.Skin = Global.A.M.A(53462)
            ' ctx has no ajax setting, so a click here posts back the full page, unlike RadMenu1.
            AddHandler contextMenu.ItemClick, AddressOf ctx_ItemClick
            Dim traceData(4) As Object
            traceData(0) = contextMenu
            traceData(2) = 15644
            traceData(3) = 93
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return contextMenu
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral22() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(116772))
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 15737
            traceData(3) = 18
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRfd() As RadFormDecorator
            Dim decorator As New RadFormDecorator()
            rfd = decorator
            decorator.ApplyStyleSheetSkin(Me)
            ' The decorator gets only a skin and an ID. Like the other controls, it is added to
            ' the form after the context menus.
            decorator.ID = Global.A.M.A(23913)
            Dim traceData(4) As Object
            traceData(0) = decorator
            traceData(2) = 15755
            traceData(3) = 52
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return decorator
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral23() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(37583))
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 15807
            traceData(3) = 10
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRadWindow1() As RadWindow
            Dim window As New RadWindow()
            RadWindow1 = window
            window.ApplyStyleSheetSkin(Me)
            ' The window's ID is set before its empty position and blank URL, after the skin from
            ' the theme has been applied.
            window.ID = Global.A.M.A(116809)
            ' Position is left empty and NavigateUrl and Title are blank. The window has nothing
            ' to show until a URL is set on it.
            window.Left = Unit.Empty
            window.NavigateUrl = ""
            window.Skin = Global.A.M.A(53462)
            ' The window gets one attribute through IAttributeAccessor, in addition to its typed
            ' properties.
            DirectCast(window, IAttributeAccessor).SetAttribute(Global.A.M.A(53477), Global.A.M.A(53496))
            window.Title = ""
            window.Top = Unit.Empty
            Dim traceData(4) As Object
            traceData(0) = window
            traceData(2) = 15908
            traceData(3) = 166
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return window
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildWindows(windows As WindowCollection)
            Dim window As RadWindow = BuildRadWindow1()
            ' RadWindow1 is the only window in the manager's collection.
            windows.Add(window)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildRwm() As RadWindowManager
            Dim windowManager As New RadWindowManager()
            rwm = windowManager
            windowManager.ApplyStyleSheetSkin(Me)
            ' The manager spans 15817 to 15817 + 318 = 16135, and RadWindow1's range of 15908 to
            ' 16074 lies inside it.
            windowManager.ID = Global.A.M.A(51440)
            Me.BuildWindows(windowManager.Windows)
            Dim traceData(4) As Object
            traceData(0) = windowManager
            traceData(2) = 15817
            traceData(3) = 318
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return windowManager
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral24() As LiteralControl
            Dim literal As New LiteralControl(Global.A.M.A(44249))
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 16135
            traceData(3) = 18
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildForm1() As HtmlForm
            Dim form As New HtmlForm()
            ' Each literal between the controls holds the markup that renders between them, so the
            ' add order here is the output order.
            form1 = form
            ' The form's ID is set before any child is added.
            form.ID = Global.A.M.A(25102)
            Dim literal5 As LiteralControl = BuildLiteral5()
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(literal5)
            ' The code block is added second, right after the opening literal, although the
            ' controls it names are built later in this method. Its content is written only at
            ' render time.
            Dim codeBlock As RadCodeBlock = BuildRadCodeBlock1()
            parser.AddParsedSubObject(codeBlock)
            Dim literal6 As LiteralControl = BuildLiteral6()
            parser.AddParsedSubObject(literal6)
            Dim hidden As HtmlInputHidden = BuildCtxRowOpts()
            parser.AddParsedSubObject(hidden)
            Dim literal7 As LiteralControl = BuildLiteral7()
            parser.AddParsedSubObject(literal7)
            ' The script manager is added ahead of the ajax manager, loading panel, menus, grid
            ' and windows. Controls that need it must come after it in the tree.
            Dim scriptManager As RadScriptManager = BuildRsm()
            parser.AddParsedSubObject(scriptManager)
            Dim literal8 As LiteralControl = BuildLiteral8()
            parser.AddParsedSubObject(literal8)
            Dim ajaxManager As RadAjaxManager = BuildRadAjaxManager1()
            parser.AddParsedSubObject(ajaxManager)
            Dim literal9 As LiteralControl = BuildLiteral9()
            parser.AddParsedSubObject(literal9)
            Dim loadingPanel As RadAjaxLoadingPanel = BuildAjload()
            parser.AddParsedSubObject(loadingPanel)
            Dim literal10 As LiteralControl = BuildLiteral10()
            parser.AddParsedSubObject(literal10)
            Dim mainMenu As RadMenu = BuildTbMain()
            parser.AddParsedSubObject(mainMenu)
            Dim literal19 As LiteralControl = BuildLiteral19()
            parser.AddParsedSubObject(literal19)
            Dim radGrid As RadGrid = BuildGrid()
            parser.AddParsedSubObject(radGrid)
            Dim literal20 As LiteralControl = BuildLiteral20()
            parser.AddParsedSubObject(literal20)
            Dim gridMenu As RadContextMenu = BuildRadMenu1()
            parser.AddParsedSubObject(gridMenu)
            Dim literal21 As LiteralControl = BuildLiteral21()
            parser.AddParsedSubObject(literal21)
            Dim contextMenu As RadContextMenu = BuildCtx()
            parser.AddParsedSubObject(contextMenu)
            Dim literal22 As LiteralControl = BuildLiteral22()
            parser.AddParsedSubObject(literal22)
            Dim decorator As RadFormDecorator = BuildRfd()
            parser.AddParsedSubObject(decorator)
            Dim literal23 As LiteralControl = BuildLiteral23()
            parser.AddParsedSubObject(literal23)
            Dim windowManager As RadWindowManager = BuildRwm()
            parser.AddParsedSubObject(windowManager)
            Dim literal24 As LiteralControl = BuildLiteral24()
            parser.AddParsedSubObject(literal24)
            Dim traceData(4) As Object
            traceData(0) = form
            traceData(2) = 612
            ' The form spans 612 to 612 + 15548 = 16160, which is where BuildLiteral25 starts.
            traceData(3) = 15548
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return form
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral25() As LiteralControl
            ' The last child of the page: the closing markup after the form.
            Dim literal As New LiteralControl(Global.A.M.A(25113))
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(2) = 16160
            traceData(3) = 20
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ctrl As maingrid_aspx)
            ' With event validation off, postbacks carrying values the server did not render are
            ' accepted instead of raising an error.
            ctrl.EnableEventValidation = False
            ' This runs before any control is built, so culture-dependent work during construction
            ' uses the request's culture.
            InitializeCulture()
            ' Children are added in output order: opening markup, head, markup, form, closing
            ' markup.
            Dim literal1 As LiteralControl = Me.BuildLiteral1()
            ' ctrl and Me are the same object here, because FrameworkInitialize passes Me.
            ' Settings applied to ctrl apply to the page the builders fill.
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(literal1)
            Dim head As HtmlHead = BuildHead()
            parser.AddParsedSubObject(head)
            Dim literal4 As LiteralControl = BuildLiteral4()
            parser.AddParsedSubObject(literal4)
            Dim form As HtmlForm = BuildForm1()
            parser.AddParsedSubObject(form)
            Dim literal25 As LiteralControl = BuildLiteral25()
            parser.AddParsedSubObject(literal25)
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialization runs first, before the resource pointer is set and the tree
            ' is built.
            MyBase.FrameworkInitialize()
            ' This must come before any render that calls WriteUTF8ResourceString. The pointer
            ' refers to the resource read once in the constructor and shared by every instance.
            Me.SetStringResourcePointer(stringResource, 0)
            ' The tree is built after the resource pointer is set and before the dependencies are
            ' added. Handlers for the grid, menus and ajax manager are attached inside it, so they
            ' exist before Init.
            Me.BuildControlTree(Me)
            ' This registers the two paths collected in the constructor as dependencies of this
            ' page.
            AddWrappedFileDependencies(fileDependencies)
        End Sub

        ''' <summary>
        ''' The value is a fixed constant, so it is the same on every instance and after every
        ''' restart of the application.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' View state is tied to this value. View state rendered under a different value no
            ' longer matches this page type.
            Return -1727605015
        End Function

        ''' <summary>
        ''' Passes the whole request to the base page. This override adds no behaviour of its own.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
