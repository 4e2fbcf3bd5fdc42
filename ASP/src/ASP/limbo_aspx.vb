' Builds the limbo page's control tree on top of ClientLimbo and serves it as an HTTP handler with
' session state. FrameworkInitialize calls BuildTree, which appends these to the page in order: a
' leading literal, a head holding a title and a literal, a middle literal, a form wrapping one
' literal, and a trailing literal. Each builder hands its finished control to
' InvokeInstrumentation in a five-slot argument array. That call does nothing unless the shared
' reflection lookup, made once for the type, found a method. The first constructor resolves the
' file dependencies into shared state, and FrameworkInitialize attaches them to every instance.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class limbo_aspx
        Inherits Global.ClientLimbo
        Implements System.Web.IHttpHandler, System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Set right after fileDependencies is filled, so only the first constructed instance wraps
        ''' the dependency list and later instances reuse the stored result.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Holds the wrapped dependency list that FrameworkInitialize adds to each page instance;
        ''' the constructor fills it before FrameworkInitialize can run.
        ''' </summary>
        Private Shared fileDependencies As Object
        ''' <summary>
        ''' Resolved once for the type. If the lookup finds nothing, this stays Nothing and every
        ''' InvokeInstrumentation call becomes a no-op.
        ''' </summary>
        Private Shared instrumentationMethod As System.Reflection.MethodInfo = GetInstrumentationMethod("")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = ""
            ' Only the first instance to reach this point builds the two-entry dependency array
            ' and wraps it.
            If Not limbo_aspx.initialized Then
                Dim dependencies(1) As String
                dependencies(0) = ""
                dependencies(1) = ""
                limbo_aspx.fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                limbo_aspx.initialized = True
            End If
            ' Unlike the dependency setup, this runs on every construction; ScriptTimeout is
            ' measured in seconds.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' The two False arguments to Type.GetType mean no exception on a missing type and
        ''' case-sensitive matching. The result is the type's public method of the given name, or
        ''' Nothing when the type cannot be found.
        ''' </summary>
        Private Shared Function GetInstrumentationMethod(ByVal methodName As String) As System.Reflection.MethodInfo
            Dim instrumentationType As Type = Type.GetType("", False, False)
            If instrumentationType IsNot Nothing Then
                Return instrumentationType.GetMethod(methodName)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' The method is invoked with a Nothing target, so only a shared method works here; the
        ''' argument array is passed through as built by the caller.
        ''' </summary>
        Private Sub InvokeInstrumentation(ByVal args As Object())
            If limbo_aspx.instrumentationMethod IsNot Nothing Then
                limbo_aspx.instrumentationMethod.Invoke(Nothing, args)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLeadingLiteral() As LiteralControl
            Dim literal As New LiteralControl("")
            ' Every builder fills this array the same way: slot 0 is the control, slot 1 stays
            ' Nothing, slots 2 and 3 are integers, and slot 4 is True for the literal builders and
            ' False for the title, head and form.
            Dim args(4) As Object
            args(0) = literal
            args(2) = 155
            args(3) = 172
            args(4) = True
            Me.InvokeInstrumentation(args)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTitleLiteral() As LiteralControl
            Dim literal As New LiteralControl("")
            Dim args(4) As Object
            args(0) = literal
            args(2) = 361
            args(3) = 13
            args(4) = True
            Me.InvokeInstrumentation(args)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlTitle
            Dim title As New HtmlTitle()
            Dim literal As LiteralControl = Me.BuildTitleLiteral()
            ' AddParsedSubObject through IParserAccessor adds the literal as the title's child,
            ' just as markup parsing would.
            Dim parser As IParserAccessor = title
            parser.AddParsedSubObject(literal)
            Dim args(4) As Object
            args(0) = title
            args(2) = 354
            args(3) = 28
            args(4) = False
            ' Containers report to the hook only after their children are attached, so it sees the
            ' complete subtree.
            Me.InvokeInstrumentation(args)
            Return title
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildHeadLiteral() As LiteralControl
            Dim literal As New LiteralControl("")
            Dim args(4) As Object
            args(0) = literal
            args(2) = 382
            args(3) = 120
            args(4) = True
            Me.InvokeInstrumentation(args)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("")
            Dim title As HtmlTitle = Me.BuildTitle()
            Dim parser As IParserAccessor = head
            ' The title is added before the head literal, so it renders first inside the head.
            parser.AddParsedSubObject(title)
            Dim literal As LiteralControl = Me.BuildHeadLiteral()
            parser.AddParsedSubObject(literal)
            Dim args(4) As Object
            args(0) = head
            args(2) = 327
            args(3) = 182
            args(4) = False
            Me.InvokeInstrumentation(args)
            Return head
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildMiddleLiteral() As LiteralControl
            Dim literal As New LiteralControl("")
            Dim args(4) As Object
            args(0) = literal
            args(2) = 509
            args(3) = 14
            args(4) = True
            Me.InvokeInstrumentation(args)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildFormLiteral() As LiteralControl
            Dim literal As New LiteralControl("")
            Dim args(4) As Object
            args(0) = literal
            args(2) = 555
            args(3) = 725
            args(4) = True
            Me.InvokeInstrumentation(args)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildForm() As HtmlForm
            Dim form As New HtmlForm()
            ' form1 is set before the form's children exist, so it refers to the same instance the
            ' page later renders.
            Me.form1 = form
            form.ID = ""
            Dim literal As LiteralControl = Me.BuildFormLiteral()
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(literal)
            Dim args(4) As Object
            args(0) = form
            args(2) = 523
            args(3) = 764
            args(4) = False
            Me.InvokeInstrumentation(args)
            Return form
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTrailingLiteral() As LiteralControl
            Dim literal As New LiteralControl("")
            Dim args(4) As Object
            args(0) = literal
            args(2) = 1287
            args(3) = 20
            args(4) = True
            Me.InvokeInstrumentation(args)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTree(ByVal page As limbo_aspx)
            ' Event validation is switched off before any control is added to the page.
            page.EnableEventValidation = False
            ' Culture is initialized before the child controls are created.
            Me.InitializeCulture()
            Dim leading As LiteralControl = Me.BuildLeadingLiteral()
            ' The five controls are added to the page in the order it renders them.
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(leading)
            Dim head As HtmlHead = Me.BuildHead()
            parser.AddParsedSubObject(head)
            Dim middle As LiteralControl = Me.BuildMiddleLiteral()
            parser.AddParsedSubObject(middle)
            Dim form As HtmlForm = Me.BuildForm()
            parser.AddParsedSubObject(form)
            Dim trailing As LiteralControl = Me.BuildTrailingLiteral()
            parser.AddParsedSubObject(trailing)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialization runs first, then the tree is built. The dependencies come
            ' from the shared field that the constructor has already filled.
            MyBase.FrameworkInitialize()
            Me.BuildTree(Me)
            Me.AddWrappedFileDependencies(limbo_aspx.fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns the same constant for every instance of this page.
            Return 783430533
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Delegates to the base Page processing, which drives FrameworkInitialize and the rest
            ' of the page lifecycle.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
