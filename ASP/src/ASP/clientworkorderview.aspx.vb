' Builds the server control tree of the client work order page on top of ClientWorkorderView. The
' tree is a head holding a title and a form with ID form1, framed by literal text. The constructor
' wraps the file dependency list once per type and keeps it in shared fields. FrameworkInitialize
' then builds the tree for each page instance and registers those dependencies.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class clientworkorderview_aspx
        Inherits ClientWorkorderView

        ''' <summary>
        ''' Shared across all instances, so only the first construction wraps the dependency list
        ''' and later instances reuse fileDependencies.
        ''' </summary>
        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = ""
            If Not initialized Then
                Dim dependencies(1) As String
                dependencies(0) = ""
                dependencies(1) = ""
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' Applied on every construction, unlike the one-time dependency setup above.
            Server.ScriptTimeout = 30000000
        End Sub

        Private Function BuildDocumentStartLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildTitleLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildTitle() As HtmlTitle
            Dim pageTitle As New HtmlTitle()
            Dim literal As LiteralControl = BuildTitleLiteral()
            ' Adding the literal through IParserAccessor places it inside the title element, so it
            ' renders between the title tags.
            Dim parser As IParserAccessor = pageTitle
            parser.AddParsedSubObject(literal)
            Return pageTitle
        End Function

        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("")
            Dim pageTitle As HtmlTitle = BuildTitle()
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(pageTitle)
            Return head
        End Function

        Private Function BuildBodyStartLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildFormContentLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildForm1() As HtmlForm
            Dim form As New HtmlForm()
            ' Kept in form1 so the page's own code can reach the form directly instead of looking
            ' it up by ID.
            form1 = form
            form.ID = "form1"
            Dim literal As LiteralControl = BuildFormContentLiteral()
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(literal)
            Return form
        End Function

        Private Function BuildDocumentEndLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Sub BuildControlTree(ctrl As clientworkorderview_aspx)
            ' Postback event validation is turned off before any child is added, so posted values
            ' are not checked against what was rendered.
            ctrl.EnableEventValidation = False
            ' Culture is initialized before the children are created, so the controls built below
            ' already see it.
            InitializeCulture()
            Dim parser As IParserAccessor = ctrl
            ' Children render in the order they are added here: opening text, head, body text,
            ' form, closing text.
            parser.AddParsedSubObject(BuildDocumentStartLiteral())
            parser.AddParsedSubObject(BuildHead())
            parser.AddParsedSubObject(BuildBodyStartLiteral())
            parser.AddParsedSubObject(BuildForm1())
            parser.AddParsedSubObject(BuildDocumentEndLiteral())
        End Sub

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            ' Uses the list the constructor stored in the shared field, which is always set by the
            ' time an instance method runs.
            AddWrappedFileDependencies(fileDependencies)
        End Sub

        ''' <summary>
        ''' Returns a fixed value for this page type rather than a computed hash.
        ''' </summary>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 783430533
        End Function

        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
