Option Strict On
Option Explicit On

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Partial Public Class workorderedit_aspx
    Inherits WorkorderEdit
    Implements System.Web.IHttpHandler

    ''' <summary>
    ''' Shared, so one flag serves every instance in the application domain. After the first
    ''' constructor fills fileDependencies, later constructors see True and skip that work.
    ''' </summary>
    Private Shared pageInitialized As Boolean

    ''' <summary>
    ''' Holds whatever GetWrappedFileDependencies returns for the four paths below. It is typed
    ''' Object so that result is kept exactly as returned and shared by every instance of this page.
    ''' </summary>
    Private Shared fileDependencies As Object

    ''' <summary>
    ''' Resolved once, when the class is first initialized. If LoadTraceHelper finds no helper type,
    ''' this stays Nothing for the life of the application domain, and every SetTraceData call
    ''' becomes a no-op.
    ''' </summary>
    Private Shared traceDataMethod As Global.System.Reflection.MethodInfo = LoadTraceHelper("")

    ''' <summary>
    ''' Runs once per page object. The base constructor runs first, then the virtual path is set,
    ''' the shared file dependencies are filled on the first construction only, and the script
    ''' timeout is raised on every request.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' The base constructor must run before anything below, because AppRelativeVirtualPath,
        ' GetWrappedFileDependencies and Server are all members inherited from the page base
        ' classes.
        MyBase.New()
        ' Set on every instance, unlike the dependency list, because each new page object starts
        ' without a path of its own.
        Me.AppRelativeVirtualPath = ""
        If Not pageInitialized Then
            ' In VB the bound in dependencies(3) is the upper index, so this array has four slots,
            ' 0 through 3. Each slot is filled below before the array is wrapped.
            Dim dependencies(3) As String
            dependencies(0) = ""
            dependencies(1) = ""
            dependencies(2) = ""
            dependencies(3) = ""
            ' The wrapped list is stored before the flag is set. If GetWrappedFileDependencies
            ' throws, pageInitialized stays False and the next constructor tries again instead of
            ' leaving the field unset.
            fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            pageInitialized = True
        End If
        ' HttpServerUtility.ScriptTimeout is in seconds. For example, 30000000 / 86400 is about
        ' 347 days. This runs on every construction, not just the first one.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Type.GetType is called with throwOnError False and ignoreCase False, so a missing or
    ''' unloadable type gives Nothing rather than an exception. A failed lookup therefore cannot
    ''' stop the shared field initializer from running. If the type exists, GetMethod looks up a
    ''' public member by name, and it throws AmbiguousMatchException when several overloads share
    ''' that name.
    ''' </summary>
    Private Shared Function LoadTraceHelper(ByVal methodName As String) As Global.System.Reflection.MethodInfo
        Dim helperType As Global.System.Type = Global.System.Type.GetType("", False, False)
        If helperType IsNot Nothing Then
            Return helperType.GetMethod(methodName)
        End If
        ' Nothing means "no helper", and SetTraceData checks for it before every call.
        Return Nothing
    End Function

    ''' <summary>
    ''' Every Build method below that traces sends its five-slot array here, so this is the single
    ''' point where trace data leaves the page.
    ''' </summary>
    Private Sub SetTraceData(ByVal parameters As Object())
        If traceDataMethod IsNot Nothing Then
            ' Invoke with a Nothing target can only call a Shared method. The array is spread out
            ' as the argument list, so with the five-element arrays built below the helper must
            ' take exactly five parameters; otherwise Invoke throws TargetParameterCountException.
            traceDataMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    ' The other pieces of this class call SetTraceData under these names.
    Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
        ' Passes the same array straight through. All three alias names therefore behave exactly
        ' like SetTraceData, including doing nothing when traceDataMethod is Nothing.
        SetTraceData(parameters)
    End Sub
    Private Sub PageInspectorSetTraceData(ByVal parameters As Object())
        SetTraceData(parameters)
    End Sub
    Private Sub SetPageInspectorTraceData(ByVal parameters As Object())
        SetTraceData(parameters)
    End Sub

    ''' <summary>
    ''' Creates one piece of static text and attaches it to this page through TemplateControl.
    ''' Nothing in this method adds it to a parent; it only builds the control, traces it and
    ''' returns it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral1() As Global.System.Web.UI.LiteralControl
        Dim ctrl As New Global.System.Web.UI.LiteralControl("")
        ctrl.TemplateControl = Me
        ' Each trace array in this class has the same layout. Slot 0 holds the control, slot 1 is
        ' never assigned and stays Nothing, and slots 2 to 4 hold two integers and a Boolean that
        ' are passed on unchanged.
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 424
        traceData(3) = 8
        ' In this class every LiteralControl passes True in slot 4, and every control that gets an
        ' ID passes False.
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Unlike BuildLiteral1, this method sets no TemplateControl. Its only caller, BuildAjload,
    ''' hands the result to the loading panel as child content.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral2() As Global.System.Web.UI.LiteralControl
        Dim ctrl As New Global.System.Web.UI.LiteralControl("")
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 515
        traceData(3) = 71
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the 75 by 75 pixel loading panel and gives it its one child literal. The AJAX
    ''' settings further down point to this panel by its ID.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildAjload() As Global.Telerik.Web.UI.RadAjaxLoadingPanel
        Dim ctrl As New Global.Telerik.Web.UI.RadAjaxLoadingPanel()
        ' The page field is assigned before any configuration, so the field and the built control
        ' are always the same object. Code elsewhere in the class reaches the panel through
        ' ajload.
        ajload = ctrl
        ctrl.TemplateControl = Me
        ' The stylesheet skin is applied before Height and Width are set. The explicit sizes that
        ' follow therefore override any size the stylesheet theme gives the panel.
        ctrl.ApplyStyleSheetSkin(Me)
        ' This ID must stay "ajload". The first updated control of every AJAX setting below names
        ' it as its LoadingPanelID, so renaming only here would leave those settings pointing at
        ' nothing.
        ctrl.ID = "ajload"
        ctrl.Height = New Global.System.Web.UI.WebControls.Unit(75.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(75.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
        ' The literal is added through IParserAccessor.AddParsedSubObject, which is the path the
        ' page parser uses for markup content. This makes the text the panel's own content, shown
        ' while an AJAX request is in progress.
        Dim literal As Global.System.Web.UI.LiteralControl = BuildLiteral2()
        Dim parser As Global.System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(literal)
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 432
        traceData(3) = 184
        traceData(4) = False
        ' Tracing happens only after the child literal is attached, so the traced control already
        ' holds its content.
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Like BuildLiteral1, this ties a static text block to the page without placing it anywhere.
    ''' Placement is left to whichever caller uses the returned control.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral3() As Global.System.Web.UI.LiteralControl
        Dim ctrl As New Global.System.Web.UI.LiteralControl("")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 616
        traceData(3) = 6
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' In every AJAX setting in this class, the first updated control is the only one that sets
    ''' LoadingPanelID. The "ajload" panel therefore covers just that control while its setting's
    ''' request runs.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting1UpdatedControl1() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        item.LoadingPanelID = "ajload"
        Return item
    End Function

    ''' <summary>
    ''' No LoadingPanelID is set here, or on items 3 to 11 of this setting. These controls refresh
    ''' on the same AJAX response without showing the panel over them.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting1UpdatedControl2() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting1UpdatedControl3() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting1UpdatedControl4() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting1UpdatedControl5() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting1UpdatedControl6() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting1UpdatedControl7() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting1UpdatedControl8() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting1UpdatedControl9() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting1UpdatedControl10() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting1UpdatedControl11() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    ''' <summary>
    ''' Adds the eleven items of setting 1 straight into the setting's own collection, in call order
    ''' 1 to 11. The first item is the one that carries the loading panel, so reordering these calls
    ''' moves the panel to a different control.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildSetting1UpdatedControls(ByVal collection As Global.Telerik.Web.UI.AjaxUpdatedControlsCollection)
        Dim item1 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting1UpdatedControl1()
        collection.Add(item1)
        Dim item2 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting1UpdatedControl2()
        collection.Add(item2)
        Dim item3 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting1UpdatedControl3()
        collection.Add(item3)
        Dim item4 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting1UpdatedControl4()
        collection.Add(item4)
        Dim item5 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting1UpdatedControl5()
        collection.Add(item5)
        Dim item6 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting1UpdatedControl6()
        collection.Add(item6)
        Dim item7 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting1UpdatedControl7()
        collection.Add(item7)
        Dim item8 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting1UpdatedControl8()
        collection.Add(item8)
        Dim item9 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting1UpdatedControl9()
        collection.Add(item9)
        Dim item10 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting1UpdatedControl10()
        collection.Add(item10)
        Dim item11 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting1UpdatedControl11()
        collection.Add(item11)
    End Sub

    ''' <summary>
    ''' An AjaxSetting pairs one initiating control (AjaxControlID) with the controls that
    ''' RadAjaxManager refreshes when that control posts back. This method fills the setting's
    ''' existing UpdatedControls collection instead of replacing it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildAjaxSetting1() As Global.Telerik.Web.UI.AjaxSetting
        Dim setting As New Global.Telerik.Web.UI.AjaxSetting()
        setting.AjaxControlID = ""
        Me.BuildSetting1UpdatedControls(setting.UpdatedControls)
        Return setting
    End Function

    ''' <summary>
    ''' Same shape as the first item of setting 1: this is the only item in setting 2 that names the
    ''' loading panel.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting2UpdatedControl1() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        item.LoadingPanelID = "ajload"
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting2UpdatedControl2() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting2UpdatedControl3() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    ''' <summary>
    ''' Setting 2 has three updated controls. Only the first of them, added here, uses the loading
    ''' panel.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildSetting2UpdatedControls(ByVal collection As Global.Telerik.Web.UI.AjaxUpdatedControlsCollection)
        Dim item1 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting2UpdatedControl1()
        collection.Add(item1)
        Dim item2 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting2UpdatedControl2()
        collection.Add(item2)
        Dim item3 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting2UpdatedControl3()
        collection.Add(item3)
    End Sub

    ''' <summary>
    ''' Builds setting 2 the same way as setting 1, with its own initiator and its own three-item
    ''' list.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildAjaxSetting2() As Global.Telerik.Web.UI.AjaxSetting
        Dim setting As New Global.Telerik.Web.UI.AjaxSetting()
        setting.AjaxControlID = ""
        BuildSetting2UpdatedControls(setting.UpdatedControls)
        Return setting
    End Function

    ''' <summary>
    ''' The only updated control in setting 3, so the loading panel covers the whole of what this
    ''' setting refreshes.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting3UpdatedControl1() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        item.LoadingPanelID = "ajload"
        Return item
    End Function

    ''' <summary>
    ''' Settings 3, 4, 5, 6 and 9 each hold exactly one updated control, and that control always
    ''' names "ajload".
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildSetting3UpdatedControls(ByVal collection As Global.Telerik.Web.UI.AjaxUpdatedControlsCollection)
        Dim item1 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting3UpdatedControl1()
        collection.Add(item1)
    End Sub

    ''' <summary>
    ''' Setting 3 refreshes a single control, the one built by BuildSetting3UpdatedControl1.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildAjaxSetting3() As Global.Telerik.Web.UI.AjaxSetting
        Dim setting As New Global.Telerik.Web.UI.AjaxSetting()
        setting.AjaxControlID = ""
        BuildSetting3UpdatedControls(setting.UpdatedControls)
        Return setting
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting4UpdatedControl1() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        item.LoadingPanelID = "ajload"
        Return item
    End Function

    ''' <summary>
    ''' One item, added in the same way as in setting 3.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildSetting4UpdatedControls(ByVal collection As Global.Telerik.Web.UI.AjaxUpdatedControlsCollection)
        Dim item1 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting4UpdatedControl1()
        collection.Add(item1)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildAjaxSetting4() As Global.Telerik.Web.UI.AjaxSetting
        Dim setting As New Global.Telerik.Web.UI.AjaxSetting()
        setting.AjaxControlID = ""
        BuildSetting4UpdatedControls(setting.UpdatedControls)
        Return setting
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting5UpdatedControl1() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        item.LoadingPanelID = "ajload"
        Return item
    End Function

    ''' <summary>
    ''' One item; the collection ends up with a single loading-panel entry.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildSetting5UpdatedControls(ByVal collection As Global.Telerik.Web.UI.AjaxUpdatedControlsCollection)
        Dim item1 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting5UpdatedControl1()
        collection.Add(item1)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildAjaxSetting5() As Global.Telerik.Web.UI.AjaxSetting
        Dim setting As New Global.Telerik.Web.UI.AjaxSetting()
        setting.AjaxControlID = ""
        BuildSetting5UpdatedControls(setting.UpdatedControls)
        Return setting
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting6UpdatedControl1() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        item.LoadingPanelID = "ajload"
        Return item
    End Function

    ''' <summary>
    ''' One item, following the same pattern as settings 3 to 5.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildSetting6UpdatedControls(ByVal collection As Global.Telerik.Web.UI.AjaxUpdatedControlsCollection)
        Dim item1 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting6UpdatedControl1()
        collection.Add(item1)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildAjaxSetting6() As Global.Telerik.Web.UI.AjaxSetting
        Dim setting As New Global.Telerik.Web.UI.AjaxSetting()
        setting.AjaxControlID = ""
        BuildSetting6UpdatedControls(setting.UpdatedControls)
        Return setting
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting7UpdatedControl1() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        item.LoadingPanelID = "ajload"
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting7UpdatedControl2() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting7UpdatedControl3() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    ''' <summary>
    ''' Setting 7 has three items, like settings 2, 8 and 10. The first item carries the panel and
    ''' the other two refresh without it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildSetting7UpdatedControls(ByVal collection As Global.Telerik.Web.UI.AjaxUpdatedControlsCollection)
        Dim item1 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting7UpdatedControl1()
        collection.Add(item1)
        Dim item2 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting7UpdatedControl2()
        collection.Add(item2)
        Dim item3 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting7UpdatedControl3()
        collection.Add(item3)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildAjaxSetting7() As Global.Telerik.Web.UI.AjaxSetting
        Dim setting As New Global.Telerik.Web.UI.AjaxSetting()
        setting.AjaxControlID = ""
        BuildSetting7UpdatedControls(setting.UpdatedControls)
        Return setting
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting8UpdatedControl1() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        item.LoadingPanelID = "ajload"
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting8UpdatedControl2() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting8UpdatedControl3() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    ''' <summary>
    ''' Same three-item layout as setting 7: only item 1 names "ajload".
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildSetting8UpdatedControls(ByVal collection As Global.Telerik.Web.UI.AjaxUpdatedControlsCollection)
        Dim item1 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting8UpdatedControl1()
        collection.Add(item1)
        Dim item2 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting8UpdatedControl2()
        collection.Add(item2)
        Dim item3 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting8UpdatedControl3()
        collection.Add(item3)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildAjaxSetting8() As Global.Telerik.Web.UI.AjaxSetting
        Dim setting As New Global.Telerik.Web.UI.AjaxSetting()
        setting.AjaxControlID = ""
        BuildSetting8UpdatedControls(setting.UpdatedControls)
        Return setting
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting9UpdatedControl1() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        item.LoadingPanelID = "ajload"
        Return item
    End Function

    ''' <summary>
    ''' Single-item setting; its only control shows the loading panel.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildSetting9UpdatedControls(ByVal collection As Global.Telerik.Web.UI.AjaxUpdatedControlsCollection)
        Dim item1 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting9UpdatedControl1()
        collection.Add(item1)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildAjaxSetting9() As Global.Telerik.Web.UI.AjaxSetting
        Dim setting As New Global.Telerik.Web.UI.AjaxSetting()
        setting.AjaxControlID = ""
        BuildSetting9UpdatedControls(setting.UpdatedControls)
        Return setting
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting10UpdatedControl1() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        item.LoadingPanelID = "ajload"
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting10UpdatedControl2() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildSetting10UpdatedControl3() As Global.Telerik.Web.UI.AjaxUpdatedControl
        Dim item As New Global.Telerik.Web.UI.AjaxUpdatedControl()
        item.ControlID = ""
        Return item
    End Function

    ''' <summary>
    ''' Three items for setting 10. The panel appears only over the control from
    ''' BuildSetting10UpdatedControl1.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildSetting10UpdatedControls(ByVal collection As Global.Telerik.Web.UI.AjaxUpdatedControlsCollection)
        Dim item1 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting10UpdatedControl1()
        collection.Add(item1)
        Dim item2 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting10UpdatedControl2()
        collection.Add(item2)
        Dim item3 As Global.Telerik.Web.UI.AjaxUpdatedControl = BuildSetting10UpdatedControl3()
        collection.Add(item3)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildAjaxSetting10() As Global.Telerik.Web.UI.AjaxSetting
        Dim setting As New Global.Telerik.Web.UI.AjaxSetting()
        setting.AjaxControlID = ""
        BuildSetting10UpdatedControls(setting.UpdatedControls)
        Return setting
    End Function

    ''' <summary>
    ''' Adds ten settings in order 1 to 10. Their item counts are 11, 3, 1, 1, 1, 1, 3, 3, 1 and 3,
    ''' which makes 28 updated controls in all, and 10 of them (one per setting) use the loading
    ''' panel.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildAjaxSettings(ByVal collection As Global.Telerik.Web.UI.AjaxSettingsCollection)
        Dim setting1 As Global.Telerik.Web.UI.AjaxSetting = BuildAjaxSetting1()
        collection.Add(setting1)
        Dim setting2 As Global.Telerik.Web.UI.AjaxSetting = BuildAjaxSetting2()
        collection.Add(setting2)
        Dim setting3 As Global.Telerik.Web.UI.AjaxSetting = BuildAjaxSetting3()
        collection.Add(setting3)
        Dim setting4 As Global.Telerik.Web.UI.AjaxSetting = BuildAjaxSetting4()
        collection.Add(setting4)
        Dim setting5 As Global.Telerik.Web.UI.AjaxSetting = BuildAjaxSetting5()
        collection.Add(setting5)
        Dim setting6 As Global.Telerik.Web.UI.AjaxSetting = BuildAjaxSetting6()
        collection.Add(setting6)
        Dim setting7 As Global.Telerik.Web.UI.AjaxSetting = BuildAjaxSetting7()
        collection.Add(setting7)
        Dim setting8 As Global.Telerik.Web.UI.AjaxSetting = BuildAjaxSetting8()
        collection.Add(setting8)
        Dim setting9 As Global.Telerik.Web.UI.AjaxSetting = BuildAjaxSetting9()
        collection.Add(setting9)
        Dim setting10 As Global.Telerik.Web.UI.AjaxSetting = BuildAjaxSetting10()
        collection.Add(setting10)
    End Sub

    ''' <summary>
    ''' Builds the AJAX manager and fills its AjaxSettings from BuildAjaxSettings. The manager is
    ''' fully configured before it is traced and returned.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildRadAjaxManager1() As Global.Telerik.Web.UI.RadAjaxManager
        Dim ctrl As New Global.Telerik.Web.UI.RadAjaxManager()
        ' Assigned before configuration, as with ajload, so the page field always refers to the
        ' manager built here.
        RadAjaxManager1 = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "RadAjaxManager1"
        ' The settings go into the manager's own AjaxSettings collection. Each AjaxSetting
        ' builder, in turn, fills the UpdatedControls collection that the setting already owns.
        Me.BuildAjaxSettings(ctrl.AjaxSettings)
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 622
        traceData(3) = 4217
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Another unplaced static text block, owned by this page through TemplateControl.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral4() As Global.System.Web.UI.LiteralControl
        Dim ctrl As New Global.System.Web.UI.LiteralControl("")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 4839
        traceData(3) = 116
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' A label stretched to the full width of its container. With view state off, any Text set in
    ''' code does not survive a postback and has to be assigned again on each request.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLabel6() As Global.System.Web.UI.WebControls.Label
        Dim ctrl As New Global.System.Web.UI.WebControls.Label()
        Label6 = ctrl
        ctrl.TemplateControl = Me
        ' Skin first, then the explicit properties below, so the values set here win over the
        ' stylesheet theme.
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Label6"
        ctrl.Text = ""
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100.0R, Global.System.Web.UI.WebControls.UnitType.Percentage)
        ' With view state disabled, the label falls back to the Text set in this method on every
        ' request unless page code sets it again.
        ctrl.EnableViewState = False
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 4955
        traceData(3) = 106
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Static text returned to the caller with the same trace layout as the other literals.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral5() As Global.System.Web.UI.LiteralControl
        Dim ctrl As New Global.System.Web.UI.LiteralControl("")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 5061
        traceData(3) = 18
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' A ten-row, full-width, read-only text area.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildEdClient() As Global.System.Web.UI.WebControls.TextBox
        Dim ctrl As New Global.System.Web.UI.WebControls.TextBox()
        edClient = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "edClient"
        ctrl.EnableViewState = False
        ' A read-only TextBox does not take its posted value back into Text. Together with
        ' disabled view state, this means the server has to fill Text on every request for it to
        ' show anything.
        ctrl.ReadOnly = True
        ' Rows only takes effect because TextMode is MultiLine on the next line, which renders a
        ' textarea. In single-line mode the value would be ignored.
        ctrl.Rows = 10
        ctrl.TextMode = Global.System.Web.UI.WebControls.TextBoxMode.MultiLine
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100.0R, Global.System.Web.UI.WebControls.UnitType.Percentage)
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 5079
        traceData(3) = 161
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Static text with the same trace layout as the other literals.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral6() As Global.System.Web.UI.LiteralControl
        Dim ctrl As New Global.System.Web.UI.LiteralControl("")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 5240
        traceData(3) = 123
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Same setup as Label6: full width, view state off, so its text must be set again on each
    ''' request.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLblSummary() As Global.System.Web.UI.WebControls.Label
        Dim ctrl As New Global.System.Web.UI.WebControls.Label()
        lblSummary = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblSummary"
        ctrl.Text = ""
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100.0R, Global.System.Web.UI.WebControls.UnitType.Percentage)
        ctrl.EnableViewState = False
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 5363
        traceData(3) = 146
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Static text, traced like the other literals.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral7() As Global.System.Web.UI.LiteralControl
        Dim ctrl As New Global.System.Web.UI.LiteralControl("")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 5509
        traceData(3) = 18
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' A single-line, full-width input. MaxLength 255 is rendered as the input's maxlength
    ''' attribute.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildEdSummary() As Global.System.Web.UI.WebControls.TextBox
        Dim ctrl As New Global.System.Web.UI.WebControls.TextBox()
        edSummary = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "edSummary"
        ctrl.MaxLength = 255
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100.0R, Global.System.Web.UI.WebControls.UnitType.Percentage)
        ' Turning off view state does not lose what the user typed, because a TextBox reloads Text
        ' from the posted form data on postback. What is lost is any Text that was set only on an
        ' earlier request.
        ctrl.EnableViewState = False
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 5527
        traceData(3) = 128
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Static text, traced like the other literals.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral8() As Global.System.Web.UI.LiteralControl
        Dim ctrl As New Global.System.Web.UI.LiteralControl("")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 5655
        traceData(3) = 69
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' A LinkButton posts the form back when clicked, unlike btnWorkorderCategoryID, which
    ''' navigates directly.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildBtnProjectID() As Global.System.Web.UI.WebControls.LinkButton
        Dim ctrl As New Global.System.Web.UI.WebControls.LinkButton()
        btnProjectID = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnProjectID"
        ' Its caption is not kept in view state, so the page has to set Text again on each
        ' request, or the link shows only the Text set here.
        ctrl.EnableViewState = False
        ctrl.Text = ""
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100.0R, Global.System.Web.UI.WebControls.UnitType.Percentage)
        ' The Click event is wired while the control is built, so the handler is already attached
        ' when the postback event fires. Note that the handler is btnProject_Click, not a name
        ' matching this control's ID.
        AddHandler ctrl.Click, AddressOf Me.btnProject_Click
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 5724
        traceData(3) = 156
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Static text, traced like the other literals.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral9() As Global.System.Web.UI.LiteralControl
        Dim ctrl As New Global.System.Web.UI.LiteralControl("")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 5880
        traceData(3) = 18
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' A full-width RadComboBox whose items are supplied by cbProject_ItemsRequested.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildCbProjectID() As Global.Telerik.Web.UI.RadComboBox
        Dim ctrl As New Global.Telerik.Web.UI.RadComboBox()
        cbProjectID = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "cbProjectID"
        ctrl.EnableViewState = False
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100.0R, Global.System.Web.UI.WebControls.UnitType.Percentage)
        ' ShowMoreResultsBox shows a "more results" area in the dropdown. MarkFirstMatch
        ' highlights the first item that matches the typed text.
        ctrl.ShowMoreResultsBox = True
        ctrl.MarkFirstMatch = True
        ' Items come from cbProject_ItemsRequested when the combo requests them. This method adds
        ' no items itself, so with view state off, the items the combo shows come through that
        ' handler.
        AddHandler ctrl.ItemsRequested, AddressOf Me.cbProject_ItemsRequested
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 5898
        traceData(3) = 243
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Static text, traced like the other literals.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral10() As Global.System.Web.UI.LiteralControl
        Dim ctrl As New Global.System.Web.UI.LiteralControl("")
        ctrl.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 6141
        traceData(3) = 69
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' Like BuildLiteral2, this sets no TemplateControl. Its only caller,
    ''' BuildBtnWorkorderCategoryID, passes it to the hyperlink as parsed content.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildLiteral11() As Global.System.Web.UI.LiteralControl
        Dim ctrl As New Global.System.Web.UI.LiteralControl("")
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 6369
        traceData(3) = 22
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

    ''' <summary>
    ''' A HyperLink renders a plain link that the browser follows directly, so clicking it raises no
    ''' server event in this page.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildBtnWorkorderCategoryID() As Global.System.Web.UI.WebControls.HyperLink
        Dim ctrl As New Global.System.Web.UI.WebControls.HyperLink()
        btnWorkorderCategoryID = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnWorkorderCategoryID"
        ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100.0R, Global.System.Web.UI.WebControls.UnitType.Percentage)
        ctrl.NavigateUrl = ""
        ctrl.Target = ""
        ' When a HyperLink has no child controls and receives a LiteralControl through
        ' AddParsedSubObject, it takes the literal's text as its own Text. That makes
        ' BuildLiteral11's text the link caption.
        Dim literal As Global.System.Web.UI.LiteralControl = BuildLiteral11()
        Dim parser As Global.System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(literal)
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(2) = 6210
        traceData(3) = 197
        traceData(4) = False
        ' Tracing comes after the caption literal is attached, matching the order used in
        ' BuildAjload.
        Me.SetTraceData(traceData)
        Return ctrl
    End Function

End Class
End Namespace
