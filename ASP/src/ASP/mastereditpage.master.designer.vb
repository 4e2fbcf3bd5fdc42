Option Strict Off
Option Explicit On

Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class mastereditpage_master
    Inherits MasterEditPage

    Private _templateCph As ITemplate
    Private Shared s_initialized As Boolean
    Private Shared s_stringResource As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/UI-Code-Behind/MasterPages/mastereditpage.master"
        If Not s_initialized Then
            s_stringResource = Me.ReadStringResource()
            s_initialized = True
        End If
        Dim index As Integer = ContentPlaceHolders.Add("cph")
    End Sub

    Private Shared s_traceControlMethod As MethodInfo = GetTraceMethod("")
    Private Shared s_traceRenderMethod As MethodInfo = GetTraceMethod("")
    Private Shared s_traceRenderEndMethod As MethodInfo = GetTraceMethod("")

    <TemplateContainer(GetType(MasterPage))>
    <TemplateInstanceAttribute(TemplateInstance.Single)>
    Public Overridable Property Template_cph() As ITemplate
        Get
            Return _templateCph
        End Get
        Set(ByVal value As ITemplate)
            _templateCph = value
        End Set
    End Property

    <DebuggerNonUserCode()>
    Private Function BuildOpeningLiteral() As LiteralControl
        Dim literal As New LiteralControl("")
        Dim args(4) As Object
        args(0) = literal
        args(2) = 207
        args(3) = 176
        args(4) = True
        Me.TraceControl(args)
        Return literal
    End Function

    Private Shared Function GetTraceMethod(ByVal methodName As String) As MethodInfo
        Dim traceType As Type = Type.GetType("", False, False)
        If traceType IsNot Nothing Then
            Return traceType.GetMethod(methodName)
        End If
        Return Nothing
    End Function

    Private Sub TraceControl(ByVal args As Object())
        If s_traceControlMethod IsNot Nothing Then
            Dim result As Object = s_traceControlMethod.Invoke(Nothing, args)
        End If
    End Sub

    Private Sub TraceRender(ByVal args As Object())
        If s_traceRenderMethod IsNot Nothing Then
            s_traceRenderMethod.Invoke(Nothing, args)
        End If
    End Sub

    Private Sub TraceRenderEnd(ByVal args As Object())
        If s_traceRenderEndMethod IsNot Nothing Then
            Dim result As Object = s_traceRenderEndMethod.Invoke(Nothing, args)
        End If
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildTitleLiteral() As LiteralControl
        Dim literal As New LiteralControl("")
        Dim args(4) As Object
        args(0) = literal
        args(2) = 417
        args(3) = 13
        args(4) = True
        Me.TraceControl(args)
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlTitle() As HtmlTitle
        Dim ctrl As New HtmlTitle()
        Dim literal As LiteralControl = BuildTitleLiteral()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(literal)
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 410
        args(3) = 28
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlHead() As HtmlHead
        Dim ctrl As New HtmlHead("head")
        Dim title As HtmlTitle = BuildControlTitle()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(title)
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 383
        args(3) = 71
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildBodyLiteral() As LiteralControl
        Dim literal As New LiteralControl("")
        Dim args(4) As Object
        args(0) = literal
        args(2) = 454
        args(3) = 14
        args(4) = True
        Me.TraceControl(args)
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlRsm() As RadScriptManager
        Dim ctrl As New RadScriptManager()
        rsm = ctrl
        ctrl.ID = "rsm"
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 506
        args(3) = 77
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlRfd() As RadFormDecorator
        Dim ctrl As New RadFormDecorator()
        rfd = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "rfd"
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 589
        args(3) = 77
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlRwm() As RadWindowManager
        Dim ctrl As New RadWindowManager()
        rwm = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "rwm"
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 673
        args(3) = 83
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlRadMenuItem2() As RadMenuItem
        Dim ctrl As New RadMenuItem()
        RadMenuItem2 = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        CType(ctrl, IAttributeAccessor).SetAttribute("", "")
        ctrl.Text = ""
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 1308
        args(3) = 126
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlRadMenuItem3() As RadMenuItem
        Dim ctrl As New RadMenuItem()
        RadMenuItem3 = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        CType(ctrl, IAttributeAccessor).SetAttribute("", "")
        ctrl.Text = ""
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 1468
        args(3) = 125
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlRadMenuItem4() As RadMenuItem
        Dim ctrl As New RadMenuItem()
        RadMenuItem4 = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        CType(ctrl, IAttributeAccessor).SetAttribute("", "")
        ctrl.Text = ""
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 1627
        args(3) = 124
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildRadMenuItem1Items(ByVal items As RadMenuItemCollection)
        Dim item2 As RadMenuItem = BuildControlRadMenuItem2()
        items.Add(item2)
        Dim item3 As RadMenuItem = BuildControlRadMenuItem3()
        items.Add(item3)
        Dim item4 As RadMenuItem = BuildControlRadMenuItem4()
        items.Add(item4)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildControlRadMenuItem1() As RadMenuItem
        Dim ctrl As New RadMenuItem()
        RadMenuItem1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        CType(ctrl, IAttributeAccessor).SetAttribute("", "")
        ctrl.ImageUrl = ""
        ctrl.Value = ""
        ctrl.ToolTip = ""
        Me.BuildRadMenuItem1Items(ctrl.Items)
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 1062
        args(3) = 775
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlRadMenuItem6() As RadMenuItem
        Dim ctrl As New RadMenuItem()
        RadMenuItem6 = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        CType(ctrl, IAttributeAccessor).SetAttribute("", "")
        ctrl.ImageUrl = ""
        ctrl.Value = ""
        ctrl.ToolTip = ""
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 1886
        args(3) = 247
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlMnuDelete() As RadMenuItem
        Dim ctrl As New RadMenuItem()
        mnuDelete = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        CType(ctrl, IAttributeAccessor).SetAttribute("", "")
        ctrl.ImageUrl = ""
        ctrl.Value = ""
        ctrl.ToolTip = ""
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 2159
        args(3) = 223
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlRadMenuItem9() As RadMenuItem
        Dim ctrl As New RadMenuItem()
        RadMenuItem9 = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        CType(ctrl, IAttributeAccessor).SetAttribute("", "")
        ctrl.Value = ""
        ctrl.ImageUrl = ""
        ctrl.ToolTip = ""
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 2408
        args(3) = 224
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlRadMenuItem5() As RadMenuItem
        Dim ctrl As New RadMenuItem()
        RadMenuItem5 = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        CType(ctrl, IAttributeAccessor).SetAttribute("", "")
        ctrl.Value = ""
        ctrl.Text = ""
        ctrl.ToolTip = ""
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 2659
        args(3) = 214
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlRadMenuItem10() As RadMenuItem
        Dim ctrl As New RadMenuItem()
        RadMenuItem10 = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        CType(ctrl, IAttributeAccessor).SetAttribute("", "")
        ctrl.ImageUrl = ""
        ctrl.Value = ""
        ctrl.ToolTip = ""
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 2899
        args(3) = 235
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildRadMenu1Items(ByVal items As RadMenuItemCollection)
        Dim item1 As RadMenuItem = BuildControlRadMenuItem1()
        items.Add(item1)
        Dim item6 As RadMenuItem = BuildControlRadMenuItem6()
        items.Add(item6)
        Dim itemDelete As RadMenuItem = BuildControlMnuDelete()
        items.Add(itemDelete)
        Dim item9 As RadMenuItem = BuildControlRadMenuItem9()
        items.Add(item9)
        Dim item5 As RadMenuItem = BuildControlRadMenuItem5()
        items.Add(item5)
        Dim item10 As RadMenuItem = BuildControlRadMenuItem10()
        items.Add(item10)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildControlRadMenu1() As RadMenu
        Dim ctrl As New RadMenu()
        RadMenu1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "RadMenu1"
        ctrl.OnClientItemClicking = ""
        BuildRadMenu1Items(ctrl.Items)
        AddHandler ctrl.ItemClick, AddressOf RadMenu1_ItemClick
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 877
        args(3) = 2323
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildErrorOpeningLiteral() As LiteralControl
        Dim literal As New LiteralControl("")
        Dim args(4) As Object
        args(0) = literal
        args(2) = 3321
        args(3) = 18
        args(4) = True
        Me.TraceControl(args)
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlPhErrors() As PlaceHolder
        Dim ctrl As New PlaceHolder()
        phErrors = ctrl
        ctrl.ID = "phErrors"
        ctrl.EnableViewState = False
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 3339
        args(3) = 88
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildErrorClosingLiteral() As LiteralControl
        Dim literal As New LiteralControl("")
        Dim args(4) As Object
        args(0) = literal
        args(2) = 3427
        args(3) = 14
        args(4) = True
        Me.TraceControl(args)
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlDivError() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("")
        divError = ctrl
        ctrl.ID = "divError"
        CType(ctrl, IAttributeAccessor).SetAttribute("", "")
        ctrl.Visible = False
        Dim openingLiteral As LiteralControl = BuildErrorOpeningLiteral()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(openingLiteral)
        Dim errors As PlaceHolder = BuildControlPhErrors()
        parser.AddParsedSubObject(errors)
        Dim closingLiteral As LiteralControl = BuildErrorClosingLiteral()
        parser.AddParsedSubObject(closingLiteral)
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 3254
        args(3) = 193
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildCphDefaultLiteral() As LiteralControl
        Dim literal As New LiteralControl("")
        Dim args(4) As Object
        args(0) = literal
        args(2) = 3585
        args(3) = 36
        args(4) = True
        Me.TraceControl(args)
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlCph() As ContentPlaceHolder
        Dim ctrl As New ContentPlaceHolder()
        cph = ctrl
        ctrl.ID = "cph"
        If ContentTemplates IsNot Nothing Then
            _templateCph = CType(ContentTemplates("cph"), ITemplate)
        End If
        If _templateCph IsNot Nothing Then
            InstantiateInContentPlaceHolder(ctrl, _templateCph)
        Else
            Dim literal As LiteralControl = BuildCphDefaultLiteral()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(literal)
        End If
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 3537
        args(3) = 109
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlForm1() As HtmlForm
        Dim ctrl As New HtmlForm()
        form1 = ctrl
        ctrl.ID = "form1"
        Dim scriptManager As RadScriptManager = BuildControlRsm()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(scriptManager)
        Dim formDecorator As RadFormDecorator = BuildControlRfd()
        parser.AddParsedSubObject(formDecorator)
        Dim windowManager As RadWindowManager = BuildControlRwm()
        parser.AddParsedSubObject(windowManager)
        Dim menu As RadMenu = BuildControlRadMenu1()
        parser.AddParsedSubObject(menu)
        Dim errorPanel As HtmlGenericControl = BuildControlDivError()
        parser.AddParsedSubObject(errorPanel)
        Dim contentHolder As ContentPlaceHolder = BuildControlCph()
        parser.AddParsedSubObject(contentHolder)
        ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.RenderForm1))
        Dim args(4) As Object
        args(0) = ctrl
        args(2) = 468
        args(3) = 32
        args(4) = False
        Me.TraceControl(args)
        Return ctrl
    End Function

    Private Sub RenderForm1(ByVal output As HtmlTextWriter, ByVal container As Control)
        Dim endArgs1(0) As Object
        endArgs1(0) = output
        TraceRenderEnd(endArgs1)
        Dim beginArgs1(4) As Object
        beginArgs1(0) = output
        beginArgs1(1) = ""
        beginArgs1(2) = 500
        beginArgs1(3) = 6
        beginArgs1(4) = True
        Me.TraceRender(beginArgs1)
        output.Write("")
        Dim endArgs2(0) As Object
        endArgs2(0) = output
        TraceRenderEnd(endArgs2)
        container.Controls(0).RenderControl(output)
        Dim beginArgs2(4) As Object
        beginArgs2(0) = output
        beginArgs2(1) = ""
        beginArgs2(2) = 583
        beginArgs2(3) = 6
        beginArgs2(4) = True
        Me.TraceRender(beginArgs2)
        output.Write("")
        Dim endArgs3(0) As Object
        endArgs3(0) = output
        TraceRenderEnd(endArgs3)
        container.Controls(1).RenderControl(output)
        Dim beginArgs3(4) As Object
        beginArgs3(0) = output
        beginArgs3(1) = ""
        beginArgs3(2) = 666
        beginArgs3(3) = 7
        beginArgs3(4) = True
        Me.TraceRender(beginArgs3)
        output.Write("")
        Dim endArgs4(0) As Object
        endArgs4(0) = output
        TraceRenderEnd(endArgs4)
        container.Controls(2).RenderControl(output)
        Dim beginArgs4(4) As Object
        beginArgs4(0) = output
        beginArgs4(1) = ""
        beginArgs4(2) = 756
        beginArgs4(3) = 121
        beginArgs4(4) = True
        Me.TraceRender(beginArgs4)
        output.Write("")
        Dim endArgs5(0) As Object
        endArgs5(0) = output
        TraceRenderEnd(endArgs5)
        container.Controls(3).RenderControl(output)
        Dim beginArgs5(4) As Object
        beginArgs5(0) = output
        beginArgs5(1) = ""
        beginArgs5(2) = 3200
        beginArgs5(3) = 54
        beginArgs5(4) = True
        Me.TraceRender(beginArgs5)
        output.Write("")
        Dim endArgs6(0) As Object
        endArgs6(0) = output
        TraceRenderEnd(endArgs6)
        container.Controls(4).RenderControl(output)
        Dim beginArgs6(4) As Object
        beginArgs6(0) = output
        beginArgs6(1) = ""
        beginArgs6(2) = 3447
        beginArgs6(3) = 90
        beginArgs6(4) = True
        Me.TraceRender(beginArgs6)
        output.Write("")
        Dim endArgs7(0) As Object
        endArgs7(0) = output
        TraceRenderEnd(endArgs7)
        container.Controls(5).RenderControl(output)
        Dim beginArgs7(4) As Object
        beginArgs7(0) = output
        beginArgs7(1) = ""
        beginArgs7(2) = 3646
        beginArgs7(3) = 58
        beginArgs7(4) = True
        Me.TraceRender(beginArgs7)
        output.Write("")
        Dim endArgs8(0) As Object
        endArgs8(0) = output
        TraceRenderEnd(endArgs8)
        Dim beginArgs8(4) As Object
        beginArgs8(0) = output
        beginArgs8(1) = ""
        beginArgs8(2) = 3728
        beginArgs8(3) = 468
        beginArgs8(4) = True
        Me.TraceRender(beginArgs8)
        Me.WriteUTF8ResourceString(output, 0, 468, True)
        Dim endArgs9(0) As Object
        endArgs9(0) = output
        TraceRenderEnd(endArgs9)
        Dim beginArgs9(4) As Object
        beginArgs9(0) = output
        beginArgs9(1) = ""
        beginArgs9(2) = 4196
        beginArgs9(3) = 18
        beginArgs9(4) = False
        Me.TraceRender(beginArgs9)
        output.Write(sDeletePrompt)
        Dim endArgs10(0) As Object
        endArgs10(0) = output
        TraceRenderEnd(endArgs10)
        Dim beginArgs10(4) As Object
        beginArgs10(0) = output
        beginArgs10(1) = ""
        beginArgs10(2) = 4214
        beginArgs10(3) = 706
        beginArgs10(4) = True
        Me.TraceRender(beginArgs10)
        Me.WriteUTF8ResourceString(output, 468, 706, True)
        Dim endArgs11(0) As Object
        endArgs11(0) = output
        TraceRenderEnd(endArgs11)
        Dim beginArgs11(4) As Object
        beginArgs11(0) = output
        beginArgs11(1) = ""
        beginArgs11(2) = 4920
        beginArgs11(3) = 7
        beginArgs11(4) = False
        Me.TraceRender(beginArgs11)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildClosingLiteral() As LiteralControl
        Dim literal As New LiteralControl("")
        Dim args(4) As Object
        args(0) = literal
        args(2) = 4927
        args(3) = 20
        args(4) = True
        Me.TraceControl(args)
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildControlTree(ByVal container As mastereditpage_master)
        Dim openingLiteral As LiteralControl = Me.BuildOpeningLiteral()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(openingLiteral)
        Dim head As HtmlHead = BuildControlHead()
        parser.AddParsedSubObject(head)
        Dim bodyLiteral As LiteralControl = BuildBodyLiteral()
        parser.AddParsedSubObject(bodyLiteral)
        Dim form As HtmlForm = BuildControlForm1()
        parser.AddParsedSubObject(form)
        Dim closingLiteral As LiteralControl = BuildClosingLiteral()
        parser.AddParsedSubObject(closingLiteral)
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(s_stringResource, 0)
        Me.BuildControlTree(Me)
    End Sub
End Class
End Namespace
