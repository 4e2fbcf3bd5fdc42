Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class ratesview_aspx
        Inherits RatesView
        Implements System.Web.IHttpHandler

        <DebuggerNonUserCode()>
        Public Sub New()
            Server.ScriptTimeout = 30000000
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildDocumentStart() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitleText() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlTitle
            Dim ctrl As New HtmlTitle()
            Dim titleText As LiteralControl = BuildTitleText()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(titleText)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHead() As HtmlHead
            Dim ctrl As New HtmlHead()
            Dim title As HtmlTitle = BuildTitle()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(title)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBodyStart() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormStart() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildScriptManager() As Telerik.Web.UI.RadScriptManager
            Dim ctrl As New Telerik.Web.UI.RadScriptManager()
            rsm = ctrl
            ctrl.ID = "rsm"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildScriptManagerEnd() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormDecorator() As Telerik.Web.UI.RadFormDecorator
            Dim ctrl As New Telerik.Web.UI.RadFormDecorator()
            rfd = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "rfd"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDetailsStart() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDetails() As Literal
            Dim ctrl As New Literal()
            litDetails = ctrl
            ctrl.ID = "litDetails"
            ctrl.Mode = LiteralMode.PassThrough
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormEnd() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildForm() As HtmlForm
            Dim ctrl As New HtmlForm()
            form1 = ctrl
            ctrl.ID = "form1"
            Dim formStart As LiteralControl = BuildFormStart()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(formStart)
            Dim scriptManager As Telerik.Web.UI.RadScriptManager = BuildScriptManager()
            parser.AddParsedSubObject(scriptManager)
            Dim scriptManagerEnd As LiteralControl = BuildScriptManagerEnd()
            parser.AddParsedSubObject(scriptManagerEnd)
            Dim formDecorator As Telerik.Web.UI.RadFormDecorator = BuildFormDecorator()
            parser.AddParsedSubObject(formDecorator)
            Dim detailsStart As LiteralControl = BuildDetailsStart()
            parser.AddParsedSubObject(detailsStart)
            Dim details As Literal = BuildDetails()
            parser.AddParsedSubObject(details)
            Dim formEnd As LiteralControl = BuildFormEnd()
            parser.AddParsedSubObject(formEnd)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDocumentEnd() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal target As ratesview_aspx)
            target.EnableEventValidation = False
            InitializeCulture()
            Dim documentStart As LiteralControl = BuildDocumentStart()
            Dim parser As IParserAccessor = target
            parser.AddParsedSubObject(documentStart)
            Dim head As HtmlHead = BuildHead()
            parser.AddParsedSubObject(head)
            Dim bodyStart As LiteralControl = BuildBodyStart()
            parser.AddParsedSubObject(bodyStart)
            Dim form As HtmlForm = BuildForm()
            parser.AddParsedSubObject(form)
            Dim documentEnd As LiteralControl = BuildDocumentEnd()
            parser.AddParsedSubObject(documentEnd)
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -613446778
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
