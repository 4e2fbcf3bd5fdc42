Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class wiki_aspx
        Inherits Wiki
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
        Private Shared _beginContextMethod As System.Reflection.MethodInfo = GetInstrumentationMethod("")
        Private Shared _endContextMethod As System.Reflection.MethodInfo = GetInstrumentationMethod("")

        <DebuggerNonUserCode()>
        Private Function BuildLeadingLiteral() As LiteralControl
            Dim literal As New LiteralControl("")
            Me.TraceControl(New Object() {literal, Nothing, 207, 174, True})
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

        Private Sub BeginRenderContext(args As Object())
            If _beginContextMethod IsNot Nothing Then
                _beginContextMethod.Invoke(Nothing, args)
            End If
        End Sub

        Private Sub EndRenderContext(args As Object())
            If _endContextMethod IsNot Nothing Then
                _endContextMethod.Invoke(Nothing, args)
            End If
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlTitle
            Dim title As New HtmlTitle()
            Me.TraceControl(New Object() {title, Nothing, 408, 15, False})
            Return title
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("")
            Dim title As HtmlTitle = BuildTitle()
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            Me.TraceControl(New Object() {head, Nothing, 381, 56, False})
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBodyStartLiteral() As LiteralControl
            Dim literal As New LiteralControl("")
            Me.TraceControl(New Object() {literal, Nothing, 437, 17, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRadScriptManager1() As Telerik.Web.UI.RadScriptManager
            Dim scriptManager As New Telerik.Web.UI.RadScriptManager()
            RadScriptManager1 = scriptManager
            scriptManager.ID = ""
            Me.TraceControl(New Object() {scriptManager, Nothing, 493, 97, False})
            Return scriptManager
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildWikipageid() As HtmlInputHidden
            Dim hidden As New HtmlInputHidden()
            wikipageid = hidden
            DirectCast(hidden, IAttributeAccessor).SetAttribute("", "")
            hidden.ID = ""
            Me.TraceControl(New Object() {hidden, Nothing, 596, 54, False})
            Return hidden
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBtnEdit() As ImageButton
            Dim button As New ImageButton()
            btnEdit = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = ""
            button.ImageUrl = ""
            AddHandler button.Click, AddressOf btnEdit_Click
            Me.TraceControl(New Object() {button, Nothing, 661, 118, False})
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRwUpload() As Telerik.Web.UI.RadWindow
            Dim uploadWindow As New Telerik.Web.UI.RadWindow()
            rwUpload = uploadWindow
            uploadWindow.ApplyStyleSheetSkin(Me)
            uploadWindow.ID = ""
            uploadWindow.Height = New Unit(300.0R, UnitType.Pixel)
            uploadWindow.Modal = True
            uploadWindow.Width = New Unit(400.0R, UnitType.Pixel)
            uploadWindow.OnClientClose = ""
            Me.TraceControl(New Object() {uploadWindow, Nothing, 789, 162, False})
            Return uploadWindow
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLitContent() As Literal
            Dim contentLiteral As New Literal()
            litContent = contentLiteral
            contentLiteral.ID = ""
            Me.TraceControl(New Object() {contentLiteral, Nothing, 984, 58, False})
            Return contentLiteral
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBtnUpload() As ImageButton
            Dim button As New ImageButton()
            btnUpload = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = ""
            button.ImageUrl = ""
            button.OnClientClick = ""
            Me.TraceControl(New Object() {button, Nothing, 1089, 146, False})
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLitFiles() As Literal
            Dim filesLiteral As New Literal()
            litFiles = filesLiteral
            filesLiteral.ID = ""
            Me.TraceControl(New Object() {filesLiteral, Nothing, 1257, 56, False})
            Return filesLiteral
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildForm1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = ""
            Dim scriptManager As Telerik.Web.UI.RadScriptManager = BuildRadScriptManager1()
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(scriptManager)
            Dim hidden As HtmlInputHidden = BuildWikipageid()
            parser.AddParsedSubObject(hidden)
            Dim editButton As ImageButton = BuildBtnEdit()
            parser.AddParsedSubObject(editButton)
            Dim uploadWindow As Telerik.Web.UI.RadWindow = BuildRwUpload()
            parser.AddParsedSubObject(uploadWindow)
            Dim contentLiteral As Literal = BuildLitContent()
            parser.AddParsedSubObject(contentLiteral)
            Dim uploadButton As ImageButton = BuildBtnUpload()
            parser.AddParsedSubObject(uploadButton)
            Dim filesLiteral As Literal = BuildLitFiles()
            parser.AddParsedSubObject(filesLiteral)
            form.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.RenderForm1))
            Me.TraceControl(New Object() {form, Nothing, 454, 32, False})
            Return form
        End Function

        Private Sub RenderForm1(writer As HtmlTextWriter, container As Control)
            EndRenderContext(New Object() {writer})
            Me.BeginRenderContext(New Object() {writer, "", 486, 7, True})
            writer.Write("")
            EndRenderContext(New Object() {writer})
            container.Controls(0).RenderControl(writer)
            Me.BeginRenderContext(New Object() {writer, "", 590, 6, True})
            writer.Write("")
            EndRenderContext(New Object() {writer})
            container.Controls(1).RenderControl(writer)
            Me.BeginRenderContext(New Object() {writer, "", 650, 11, True})
            writer.Write("")
            EndRenderContext(New Object() {writer})
            container.Controls(2).RenderControl(writer)
            Me.BeginRenderContext(New Object() {writer, "", 779, 10, True})
            writer.Write("")
            EndRenderContext(New Object() {writer})
            container.Controls(3).RenderControl(writer)
            Me.BeginRenderContext(New Object() {writer, "", 951, 33, True})
            writer.Write("")
            EndRenderContext(New Object() {writer})
            container.Controls(4).RenderControl(writer)
            Me.BeginRenderContext(New Object() {writer, "", 1042, 47, True})
            writer.Write("")
            EndRenderContext(New Object() {writer})
            container.Controls(5).RenderControl(writer)
            Me.BeginRenderContext(New Object() {writer, "", 1235, 22, True})
            writer.Write("")
            EndRenderContext(New Object() {writer})
            container.Controls(6).RenderControl(writer)
            Me.BeginRenderContext(New Object() {writer, "", 1313, 367, True})
            Me.WriteUTF8ResourceString(writer, 1174, 367, True)
            EndRenderContext(New Object() {writer})
            Me.BeginRenderContext(New Object() {writer, "", 1680, 18, False})
            writer.Write(sDeletePrompt)
            EndRenderContext(New Object() {writer})
            Me.BeginRenderContext(New Object() {writer, "", 1698, 141, True})
            writer.Write("")
            EndRenderContext(New Object() {writer})
            Me.BeginRenderContext(New Object() {writer, "", 1839, 7, False})
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildDocumentEndLiteral() As LiteralControl
            Dim literal As New LiteralControl("")
            Me.TraceControl(New Object() {literal, Nothing, 1846, 29, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(targetPage As wiki_aspx)
            targetPage.EnableViewState = False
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
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1483470144
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
