Namespace ASP
    ''' <summary>
    ''' Page class for the sign-in page. It builds its whole control tree in code and inherits the
    ''' rest of its behaviour from Login, including the login click handler.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class login_aspx
        Inherits Login
        Implements System.Web.IHttpHandler, System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' These shared fields are filled by the first instance in each application domain, and
        ''' every later request reuses them.
        ''' </summary>
        Private Shared initialized As Boolean
        Private Shared stringResource As Object
        Private Shared fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = ""
            ' Only the first construction reads the string resource and wraps the dependency list;
            ' later instances reuse the stored values.
            If Not initialized Then
                stringResource = Me.ReadStringResource()
                ' The upper bound in Dim is 1, so this array has two slots, index 0 and index 1.
                Dim dependencies(1) As String
                dependencies(0) = ""
                dependencies(1) = ""
                ' The list is wrapped once here and then registered through
                ' AddWrappedFileDependencies on every request.
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' ScriptTimeout is in seconds, so 30000000 is about 347 days. This line sits outside
            ' the If, so it runs on every construction, not only the first.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' This is resolved once, when the type is first used. If the helper type or method cannot
        ''' be found it stays Nothing, and every trace call does nothing.
        ''' </summary>
        Private Shared traceDataMethod As System.Reflection.MethodInfo = LoadTraceHelper("")

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLiteral1() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            ' Five slots are passed by position to the trace helper: the control in slot 0, slot 1
            ' left Nothing, two integers and a flag. Every Build function below repeats this
            ' layout.
            Dim data(4) As Object
            data(0) = c
            data(2) = 173
            data(3) = 172
            data(4) = True
            Me.SetTraceData(data)
            Return c
        End Function

        Private Shared Function LoadTraceHelper(ByVal helperName As String) As System.Reflection.MethodInfo
            ' With throwOnError False, a type that cannot be found returns Nothing instead of
            ' throwing. With ignoreCase False the name must match case exactly.
            Dim helperType As System.Type = System.Type.GetType("", False, False)
            If helperType IsNot Nothing Then
                ' GetMethod returns Nothing when no public method of that name exists, and that
                ' leaves tracing off.
                Return helperType.GetMethod(helperName)
            End If
            Return Nothing
        End Function

        Private Sub SetTraceData(ByVal parameters As Object())
            If traceDataMethod IsNot Nothing Then
                ' The target is Nothing, so the helper has to be a shared method. Its return value
                ' is ignored.
                Dim result As Object = traceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildStyleLink() As System.Web.UI.HtmlControls.HtmlLink
            Dim c As New System.Web.UI.HtmlControls.HtmlLink()
            DirectCast(c, System.Web.UI.IAttributeAccessor).SetAttribute("", "")
            c.Href = ""
            Dim data(4) As Object
            data(0) = c
            data(2) = 372
            data(3) = 45
            data(4) = False
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTitleLiteral() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim data(4) As Object
            data(0) = c
            data(2) = 762
            data(3) = 7
            data(4) = True
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTitle() As System.Web.UI.HtmlControls.HtmlTitle
            Dim c As New System.Web.UI.HtmlControls.HtmlTitle()
            Dim titleText As System.Web.UI.LiteralControl = BuildTitleLiteral()
            Dim parser As System.Web.UI.IParserAccessor = c
            parser.AddParsedSubObject(titleText)
            Dim data(4) As Object
            data(0) = c
            data(2) = 755
            data(3) = 22
            data(4) = False
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildHead() As System.Web.UI.HtmlControls.HtmlHead
            Dim c As New System.Web.UI.HtmlControls.HtmlHead("")
            Dim styleLink As System.Web.UI.HtmlControls.HtmlLink = BuildStyleLink()
            Dim parser As System.Web.UI.IParserAccessor = c
            ' The style link is added before the title, so it renders first inside the head
            ' element.
            parser.AddParsedSubObject(styleLink)
            Dim pageTitle As System.Web.UI.HtmlControls.HtmlTitle = BuildTitle()
            parser.AddParsedSubObject(pageTitle)
            Dim data(4) As Object
            data(0) = c
            data(2) = 345
            data(3) = 441
            data(4) = False
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLiteral2() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim data(4) As Object
            data(0) = c
            data(2) = 786
            data(3) = 10
            data(4) = True
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildPnlclhead() As System.Web.UI.WebControls.Panel
            Dim c As New System.Web.UI.WebControls.Panel()
            ' The field is set before any property, so code in Login can reach this panel through
            ' pnlclhead.
            pnlclhead = c
            ' The skin is applied before the explicit properties, so the values set on the
            ' following lines override anything the skin sets.
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            Dim data(4) As Object
            data(0) = c
            data(2) = 796
            data(3) = 53
            data(4) = False
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLiteral3() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim data(4) As Object
            data(0) = c
            data(2) = 849
            data(3) = 6
            data(4) = True
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLiteral4() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim data(4) As Object
            data(0) = c
            data(2) = 938
            data(3) = 36
            data(4) = True
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildImgServiceManagement() As System.Web.UI.WebControls.Image
            Dim c As New System.Web.UI.WebControls.Image()
            img_service_management = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            c.ImageUrl = ""
            Dim data(4) As Object
            data(0) = c
            data(2) = 974
            data(3) = 85
            data(4) = False
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLiteral5() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim data(4) As Object
            data(0) = c
            data(2) = 1059
            data(3) = 48
            data(4) = True
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildImage3() As System.Web.UI.WebControls.Image
            Dim c As New System.Web.UI.WebControls.Image()
            Image3 = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            c.AlternateText = ""
            c.ImageUrl = ""
            Dim data(4) As Object
            data(0) = c
            data(2) = 1107
            data(3) = 99
            data(4) = False
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLiteral6() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim data(4) As Object
            data(0) = c
            data(2) = 1206
            data(3) = 10
            data(4) = True
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEdUserName() As System.Web.UI.WebControls.TextBox
            Dim c As New System.Web.UI.WebControls.TextBox()
            edUserName = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            ' Columns only sets the visible width in characters. It does not limit how much can be
            ' typed.
            c.Columns = 32
            Dim data(4) As Object
            data(0) = c
            data(2) = 1216
            data(3) = 71
            data(4) = False
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLiteral7() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim data(4) As Object
            data(0) = c
            data(2) = 1287
            data(3) = 42
            data(4) = True
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildImage2() As System.Web.UI.WebControls.Image
            Dim c As New System.Web.UI.WebControls.Image()
            Image2 = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            c.AlternateText = ""
            c.ImageUrl = ""
            Dim data(4) As Object
            data(0) = c
            data(2) = 1329
            data(3) = 107
            data(4) = False
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLiteral8() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim data(4) As Object
            data(0) = c
            data(2) = 1436
            data(3) = 10
            data(4) = True
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEdPassword() As System.Web.UI.WebControls.TextBox
            Dim c As New System.Web.UI.WebControls.TextBox()
            edPassword = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            c.Columns = 32
            ' Password mode shows the box masked and does not write its value back into the page
            ' after a postback, so the password has to be typed again each time.
            c.TextMode = System.Web.UI.WebControls.TextBoxMode.Password
            Dim data(4) As Object
            data(0) = c
            data(2) = 1446
            data(3) = 91
            data(4) = False
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLiteral9() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim data(4) As Object
            data(0) = c
            data(2) = 1537
            data(3) = 42
            data(4) = True
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildBtnLogin() As System.Web.UI.WebControls.ImageButton
            Dim c As New System.Web.UI.WebControls.ImageButton()
            btnLogin = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            c.AlternateText = ""
            c.ImageUrl = ""
            ' Clicks go to btnLogin_Click1 on the base class. The handler is attached while the
            ' tree is built, so every request has it.
            AddHandler c.Click, AddressOf btnLogin_Click1
            Dim data(4) As Object
            data(0) = c
            data(2) = 1579
            data(3) = 147
            data(4) = False
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLiteral10() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim data(4) As Object
            data(0) = c
            data(2) = 1726
            data(3) = 65
            data(4) = True
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLit() As System.Web.UI.WebControls.Literal
            Dim c As New System.Web.UI.WebControls.Literal()
            lit = c
            c.ID = ""
            Dim data(4) As Object
            data(0) = c
            data(2) = 1791
            data(3) = 51
            data(4) = False
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLiteral11() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim data(4) As Object
            data(0) = c
            data(2) = 1842
            data(3) = 18
            data(4) = True
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildForm1() As System.Web.UI.HtmlControls.HtmlForm
            Dim c As New System.Web.UI.HtmlControls.HtmlForm()
            form1 = c
            c.ID = ""
            c.DefaultButton = ""
            c.DefaultFocus = ""
            Dim literal4 As System.Web.UI.LiteralControl = BuildLiteral4()
            ' Children are added in this order and render in this order, so moving a call moves
            ' that element in the page output.
            Dim parser As System.Web.UI.IParserAccessor = c
            parser.AddParsedSubObject(literal4)
            Dim imgServiceManagement As System.Web.UI.WebControls.Image = BuildImgServiceManagement()
            parser.AddParsedSubObject(imgServiceManagement)
            Dim literal5 As System.Web.UI.LiteralControl = BuildLiteral5()
            parser.AddParsedSubObject(literal5)
            Dim img3 As System.Web.UI.WebControls.Image = BuildImage3()
            parser.AddParsedSubObject(img3)
            Dim literal6 As System.Web.UI.LiteralControl = BuildLiteral6()
            parser.AddParsedSubObject(literal6)
            Dim userNameBox As System.Web.UI.WebControls.TextBox = BuildEdUserName()
            parser.AddParsedSubObject(userNameBox)
            Dim literal7 As System.Web.UI.LiteralControl = BuildLiteral7()
            parser.AddParsedSubObject(literal7)
            Dim img2 As System.Web.UI.WebControls.Image = BuildImage2()
            parser.AddParsedSubObject(img2)
            Dim literal8 As System.Web.UI.LiteralControl = BuildLiteral8()
            parser.AddParsedSubObject(literal8)
            Dim passwordBox As System.Web.UI.WebControls.TextBox = BuildEdPassword()
            parser.AddParsedSubObject(passwordBox)
            Dim literal9 As System.Web.UI.LiteralControl = BuildLiteral9()
            parser.AddParsedSubObject(literal9)
            Dim loginButton As System.Web.UI.WebControls.ImageButton = BuildBtnLogin()
            parser.AddParsedSubObject(loginButton)
            Dim literal10 As System.Web.UI.LiteralControl = BuildLiteral10()
            parser.AddParsedSubObject(literal10)
            Dim litControl As System.Web.UI.WebControls.Literal = BuildLit()
            parser.AddParsedSubObject(litControl)
            Dim literal11 As System.Web.UI.LiteralControl = BuildLiteral11()
            parser.AddParsedSubObject(literal11)
            Dim data(4) As Object
            data(0) = c
            data(2) = 855
            data(3) = 1012
            data(4) = False
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLiteral12() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim data(4) As Object
            data(0) = c
            data(2) = 1867
            data(3) = 69
            data(4) = True
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLitcomp() As System.Web.UI.WebControls.Literal
            Dim c As New System.Web.UI.WebControls.Literal()
            litcomp = c
            c.ID = ""
            Dim data(4) As Object
            data(0) = c
            data(2) = 1936
            data(3) = 55
            data(4) = False
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLiteral13() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim data(4) As Object
            data(0) = c
            data(2) = 1991
            data(3) = 74
            data(4) = True
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildPnlclfoot() As System.Web.UI.WebControls.Panel
            Dim c As New System.Web.UI.WebControls.Panel()
            pnlclfoot = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = ""
            Dim data(4) As Object
            data(0) = c
            data(2) = 2065
            data(3) = 53
            data(4) = False
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLiteral14() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim data(4) As Object
            data(0) = c
            data(2) = 2118
            data(3) = 36
            data(4) = True
            Me.SetTraceData(data)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal ctrl As login_aspx)
            ' View state and event validation are switched off before any child control is added,
            ' so the setting covers the whole page.
            ctrl.EnableViewState = False
            ctrl.EnableEventValidation = False
            ' Culture is set before the tree is built, so anything culture-sensitive during
            ' construction already sees it.
            InitializeCulture()
            Dim literal1 As System.Web.UI.LiteralControl = Me.BuildLiteral1()
            ' The page itself is the parser target, so these top-level nodes become direct
            ' children of the page, in render order.
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(literal1)
            Dim head As System.Web.UI.HtmlControls.HtmlHead = BuildHead()
            parser.AddParsedSubObject(head)
            Dim literal2 As System.Web.UI.LiteralControl = BuildLiteral2()
            parser.AddParsedSubObject(literal2)
            Dim headPanel As System.Web.UI.WebControls.Panel = BuildPnlclhead()
            parser.AddParsedSubObject(headPanel)
            Dim literal3 As System.Web.UI.LiteralControl = BuildLiteral3()
            parser.AddParsedSubObject(literal3)
            Dim form As System.Web.UI.HtmlControls.HtmlForm = BuildForm1()
            parser.AddParsedSubObject(form)
            Dim literal12 As System.Web.UI.LiteralControl = BuildLiteral12()
            parser.AddParsedSubObject(literal12)
            Dim compLiteral As System.Web.UI.WebControls.Literal = BuildLitcomp()
            parser.AddParsedSubObject(compLiteral)
            Dim literal13 As System.Web.UI.LiteralControl = BuildLiteral13()
            parser.AddParsedSubObject(literal13)
            Dim footPanel As System.Web.UI.WebControls.Panel = BuildPnlclfoot()
            parser.AddParsedSubObject(footPanel)
            Dim literal14 As System.Web.UI.LiteralControl = BuildLiteral14()
            parser.AddParsedSubObject(literal14)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base runs first. The string resource is then attached before BuildControlTree,
            ' and file dependencies are registered only after the tree exists.
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(stringResource, 0)
            Me.BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1773818593
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' This only forwards to the base page pipeline; it is here because the class
            ' implements IHttpHandler directly.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
