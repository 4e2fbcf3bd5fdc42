Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Page class for the help page. It derives from help and builds the head with its title, then
    ''' a form holding the two Literal slots litVer and litTechInfo that the code-behind fills in.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class help_aspx
        Inherits help

        Private Shared _initialized As Boolean
        Private Shared _fileDependencies As Object
        ''' <summary>
        ''' Resolved once, when the class is first used. If the lookup finds nothing, this stays
        ''' Nothing and every SetTraceData call does nothing.
        ''' </summary>
        Private Shared _traceMethod As MethodInfo = GetTraceMethod("")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = ""
            ' The dependency list is built only by the first instance and then shared. Later
            ' instances reuse the stored wrapper.
            If Not _initialized Then
                ' In VB, New String(1) gives an upper bound of 1, so this array holds two
                ' elements.
                Dim dependencies() As String = New String(1) {}
                dependencies(0) = ""
                dependencies(1) = ""
                _fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                _initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildDocumentLiteral() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            ' Five slots, since the upper bound is 4. Slot 0 holds the control and slot 1 stays
            ' Nothing. The same layout is repeated in every Build method.
            Dim data() As Object = New Object(4) {}
            data(0) = literal
            data(2) = 147
            data(3) = 172
            data(4) = True
            Me.SetTraceData(data)
            Return literal
        End Function

        Private Shared Function GetTraceMethod(ByVal methodName As String) As MethodInfo
            ' Passing throwOnError False makes this return Nothing instead of throwing when the
            ' type cannot be found.
            Dim traceType As Type = Type.GetType("", False, False)
            If traceType IsNot Nothing Then
                ' GetMethod returns Nothing when no public method has this name. It throws
                ' AmbiguousMatchException when the name is overloaded.
                Return traceType.GetMethod(methodName)
            End If
            Return Nothing
        End Function

        Private Sub SetTraceData(ByVal data() As Object)
            If _traceMethod IsNot Nothing Then
                ' Invoked with no target object, so the method must be Shared and must take five
                ' parameters. Its return value is ignored.
                Dim result As Object = _traceMethod.Invoke(Nothing, data)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTitleLiteral() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            Dim data() As Object = New Object(4) {}
            data(0) = literal
            data(2) = 353
            data(3) = 20
            data(4) = True
            Me.SetTraceData(data)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlTitle
            Dim title As HtmlTitle = New HtmlTitle()
            Dim literal As LiteralControl = BuildTitleLiteral()
            ' The literal must be added as a parsed child before this title is itself added to the
            ' head.
            Dim parser As IParserAccessor = title
            parser.AddParsedSubObject(literal)
            Dim data() As Object = New Object(4) {}
            data(0) = title
            data(2) = 346
            data(3) = 35
            data(4) = False
            Me.SetTraceData(data)
            Return title
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildHead() As HtmlHead
            Dim head As HtmlHead = New HtmlHead("")
            Dim title As HtmlTitle = BuildTitle()
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            Dim data() As Object = New Object(4) {}
            data(0) = head
            data(2) = 319
            data(3) = 71
            data(4) = False
            Me.SetTraceData(data)
            Return head
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildBodyLiteral() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            Dim data() As Object = New Object(4) {}
            data(0) = literal
            data(2) = 390
            data(3) = 14
            data(4) = True
            Me.SetTraceData(data)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildFormStartLiteral() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            Dim data() As Object = New Object(4) {}
            data(0) = literal
            data(2) = 436
            data(3) = 53
            data(4) = True
            Me.SetTraceData(data)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLitVer() As Literal
            Dim control As Literal = New Literal()
            ' Assigning the field before returning lets the code-behind reach this slot and fill
            ' in the version text.
            Me.litVer = control
            control.ID = "litVer"
            Dim data() As Object = New Object(4) {}
            data(0) = control
            data(2) = 489
            data(3) = 54
            data(4) = False
            Me.SetTraceData(data)
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildSeparatorLiteral() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            Dim data() As Object = New Object(4) {}
            data(0) = literal
            data(2) = 543
            data(3) = 70
            data(4) = True
            Me.SetTraceData(data)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLitTechInfo() As Literal
            Dim control As Literal = New Literal()
            ' Same pattern as litVer. This field is where the code-behind writes the technical
            ' details.
            Me.litTechInfo = control
            control.ID = "litTechInfo"
            Dim data() As Object = New Object(4) {}
            data(0) = control
            data(2) = 613
            data(3) = 59
            data(4) = False
            Me.SetTraceData(data)
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildFormEndLiteral() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            Dim data() As Object = New Object(4) {}
            data(0) = literal
            data(2) = 672
            data(3) = 34
            data(4) = True
            Me.SetTraceData(data)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildForm() As HtmlForm
            Dim form As HtmlForm = New HtmlForm()
            Me.form1 = form
            form.ID = "form1"
            ' The order of the AddParsedSubObject calls is the render order: start text, version,
            ' separator, technical info, end text.
            Dim startLiteral As LiteralControl = BuildFormStartLiteral()
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(startLiteral)
            Dim versionLiteral As Literal = BuildLitVer()
            parser.AddParsedSubObject(versionLiteral)
            Dim separatorLiteral As LiteralControl = BuildSeparatorLiteral()
            parser.AddParsedSubObject(separatorLiteral)
            Dim techInfoLiteral As Literal = BuildLitTechInfo()
            parser.AddParsedSubObject(techInfoLiteral)
            Dim endLiteral As LiteralControl = BuildFormEndLiteral()
            parser.AddParsedSubObject(endLiteral)
            Dim data() As Object = New Object(4) {}
            data(0) = form
            data(2) = 404
            data(3) = 309
            data(4) = False
            Me.SetTraceData(data)
            Return form
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildDocumentEndLiteral() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("")
            Dim data() As Object = New Object(4) {}
            data(0) = literal
            data(2) = 713
            data(3) = 20
            data(4) = True
            Me.SetTraceData(data)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal page As help_aspx)
            page.EnableEventValidation = False
            ' Culture is set up before any child control is built.
            Me.InitializeCulture()
            ' The top-level order is document text, head, body text, form, then closing text.
            ' Changing it reorders the output.
            Dim documentLiteral As LiteralControl = Me.BuildDocumentLiteral()
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(documentLiteral)
            Dim head As HtmlHead = BuildHead()
            parser.AddParsedSubObject(head)
            Dim bodyLiteral As LiteralControl = BuildBodyLiteral()
            parser.AddParsedSubObject(bodyLiteral)
            Dim form As HtmlForm = BuildForm()
            parser.AddParsedSubObject(form)
            Dim endLiteral As LiteralControl = BuildDocumentEndLiteral()
            parser.AddParsedSubObject(endLiteral)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base setup runs first, then the control tree is built, then the shared
            ' dependencies are attached for this request.
            MyBase.FrameworkInitialize()
            Me.BuildControlTree(Me)
            Me.AddWrappedFileDependencies(_fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' A fixed value. It must be the same for every instance of this type.
            Return 1098043492
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
