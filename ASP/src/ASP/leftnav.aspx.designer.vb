Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class leftnav_aspx
        Inherits nav
        Implements System.Web.IHttpHandler

        Private Shared _initialized As Boolean
        Private Shared _stringResource As Object
        Private Shared _fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = ""
            If Not _initialized Then
                _stringResource = Me.ReadStringResource()
                Dim dependencies(1) As String
                dependencies(0) = ""
                dependencies(1) = ""
                _fileDependencies = GetWrappedFileDependencies(dependencies)
                _initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Private Shared _controlTraceMethod As System.Reflection.MethodInfo = GetInstrumentationMethod("")

        <DebuggerNonUserCode()>
        Private Function BuildLeadingLiteral() As LiteralControl
            Dim literal As New LiteralControl("")
            Me.TraceControl(New Object() {literal, Nothing, 265, 170, True})
            Return literal
        End Function

        Private Shared Function GetInstrumentationMethod(methodName As String) As System.Reflection.MethodInfo
            Dim listenerType As Type = Type.GetType("", False, False)
            If listenerType IsNot Nothing Then
                Return listenerType.GetMethod(methodName)
            End If
            Return Nothing
        End Function

        Private Sub TraceControl(args As Object())
            If _controlTraceMethod IsNot Nothing Then
                _controlTraceMethod.Invoke(Nothing, args)
            End If
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlTitle
            Dim title As New HtmlTitle()
            Me.TraceControl(New Object() {title, Nothing, 462, 15, False})
            Return title
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("")
            Dim title As HtmlTitle = BuildTitle()
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            Me.TraceControl(New Object() {head, Nothing, 435, 51, False})
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBodyStartLiteral() As LiteralControl
            Dim literal As New LiteralControl("")
            Me.TraceControl(New Object() {literal, Nothing, 486, 14, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormStartLiteral() As LiteralControl
            Dim literal As New LiteralControl("")
            Me.TraceControl(New Object() {literal, Nothing, 532, 21, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRsm() As Telerik.Web.UI.RadScriptManager
            Dim scriptManager As New Telerik.Web.UI.RadScriptManager()
            rsm = scriptManager
            scriptManager.ID = ""
            Me.TraceControl(New Object() {scriptManager, Nothing, 553, 87, False})
            Return scriptManager
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildPanelSeparatorLiteral() As LiteralControl
            Dim literal As New LiteralControl("")
            Me.TraceControl(New Object() {literal, Nothing, 640, 10, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildNavPanel() As Telerik.Web.UI.RadPanelBar
            Dim panelBar As New Telerik.Web.UI.RadPanelBar()
            NavPanel = panelBar
            panelBar.ApplyStyleSheetSkin(Me)
            panelBar.ID = ""
            panelBar.OnClientItemClicked = ""
            Me.TraceControl(New Object() {panelBar, Nothing, 650, 110, False})
            Return panelBar
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormEndLiteral() As LiteralControl
            Dim literal As New LiteralControl("")
            Me.TraceControl(New Object() {literal, Nothing, 760, 211, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildForm1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = ""
            Dim formStartLiteral As LiteralControl = BuildFormStartLiteral()
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(formStartLiteral)
            Dim scriptManager As Telerik.Web.UI.RadScriptManager = BuildRsm()
            parser.AddParsedSubObject(scriptManager)
            Dim separatorLiteral As LiteralControl = BuildPanelSeparatorLiteral()
            parser.AddParsedSubObject(separatorLiteral)
            Dim panelBar As Telerik.Web.UI.RadPanelBar = BuildNavPanel()
            parser.AddParsedSubObject(panelBar)
            Dim formEndLiteral As LiteralControl = BuildFormEndLiteral()
            parser.AddParsedSubObject(formEndLiteral)
            Me.TraceControl(New Object() {form, Nothing, 500, 478, False})
            Return form
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDocumentEndLiteral() As LiteralControl
            Dim literal As New LiteralControl("")
            Me.TraceControl(New Object() {literal, Nothing, 978, 20, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(targetPage As leftnav_aspx)
            targetPage.EnableViewState = False
            targetPage.EnableEventValidation = False
            InitializeCulture()
            Dim leadingLiteral As LiteralControl = Me.BuildLeadingLiteral()
            Dim parser As IParserAccessor = targetPage
            parser.AddParsedSubObject(leadingLiteral)
            Dim head As HtmlHead = BuildHead()
            parser.AddParsedSubObject(head)
            Dim bodyStartLiteral As LiteralControl = BuildBodyStartLiteral()
            parser.AddParsedSubObject(bodyStartLiteral)
            Dim form As HtmlForm = BuildForm1()
            parser.AddParsedSubObject(form)
            Dim documentEndLiteral As LiteralControl = BuildDocumentEndLiteral()
            parser.AddParsedSubObject(documentEndLiteral)
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(_stringResource, 0)
            Me.BuildControlTree(Me)
            AddWrappedFileDependencies(_fileDependencies)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 794144034
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
