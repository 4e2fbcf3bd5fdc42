Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class support_aspx
        Inherits DefaultCl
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
        Private Function BuildFormContent() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildForm() As HtmlForm
            Dim ctrl As New HtmlForm()
            form1 = ctrl
            ctrl.ID = "form1"
            Dim content As LiteralControl = BuildFormContent()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(content)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDocumentEnd() As LiteralControl
            Dim ctrl As New LiteralControl("")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal target As support_aspx)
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
            Return 783430533
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
