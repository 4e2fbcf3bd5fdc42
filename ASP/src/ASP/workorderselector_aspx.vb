Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class workorderselector_aspx
    Inherits Global.WorkorderSelector
    Implements System.Web.IHttpHandler

    ''' <summary>
    ''' Shared across all requests for this page type. They are filled once, by the first instance
    ''' built, and reused after that.
    ''' </summary>
    Private Shared __initialized As Boolean
    Private Shared __stringResources As Object
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' The same path is used again below as the first file dependency, so the page depends on
        ' its own file.
        Me.AppRelativeVirtualPath = A.M.A(25154)
        If Not __initialized Then
            __stringResources = Me.ReadStringResource()
            ' Two entries, indexes 0 and 1. The first is this page's own path.
            Dim files(1) As String
            files(0) = A.M.A(25154)
            files(1) = A.M.A(25203)
            __fileDependencies = GetWrappedFileDependencies((files))
            __initialized = True
        End If
        ' The value is in seconds: 30,000,000 / 86,400 is about 347 days.
        Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Looked up once when the type loads. If the helper type or method is not found, this stays
    ''' Nothing, and every trace call below does nothing.
    ''' </summary>
    Private Shared __GeneratedControlMethod As System.Reflection.MethodInfo = GetGeneratedControlMethod(A.M.A(25258))

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl((A.M.A(23137)))
        ' The first element is the control and the last is True for literal markup. Element
        ' controls pass False.
        Me.__SetTraceData(New Object() {__ctrl, Nothing, 265, 170, True})
        Return __ctrl

    End Function

    ''' <summary>
    ''' GetType is called with throwOnError False, so a missing type returns Nothing instead of
    ''' raising. GetMethod also returns Nothing when no public method has that name.
    ''' </summary>
    Private Shared Function GetGeneratedControlMethod(ByVal methodName As System.String) As System.Reflection.MethodInfo

        Dim helperType As System.Type = System.Type.GetType(A.M.A(23479), False, False)
        If helperType IsNot Nothing Then
            Return helperType.GetMethod(methodName)
        End If
        Return Nothing

    End Function

    Private Sub __SetTraceData(ByVal parameters As Object())

        If __GeneratedControlMethod IsNot Nothing Then
            ' Invoked with a Nothing target, so the looked-up method must be Shared.
            __GeneratedControlMethod.Invoke(Nothing, parameters)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlTitle

        Dim __ctrl As System.Web.UI.HtmlControls.HtmlTitle
        __ctrl = New System.Web.UI.HtmlControls.HtmlTitle()
        Me.__SetTraceData(New Object() {__ctrl, Nothing, 462, 15, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control1() As System.Web.UI.HtmlControls.HtmlHead

        Dim __ctrl As System.Web.UI.HtmlControls.HtmlHead
        __ctrl = New System.Web.UI.HtmlControls.HtmlHead((A.M.A(23855)))
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl

             ' The title is added inside the head before the head is returned and placed in the
             ' page.
             __parser.AddParsedSubObject(Me.__BuildControl__control3())

        Me.__SetTraceData(New Object() {__ctrl, Nothing, 435, 51, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl((A.M.A(23864)))
        Me.__SetTraceData(New Object() {__ctrl, Nothing, 486, 14, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl((A.M.A(23893)))
        Me.__SetTraceData(New Object() {__ctrl, Nothing, 532, 6, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As Telerik.Web.UI.RadScriptManager

        Dim __ctrl As Telerik.Web.UI.RadScriptManager
        __ctrl = New Telerik.Web.UI.RadScriptManager()
        ' The field is assigned before the ID and other properties are set, so the page field and
        ' the tree hold the same instance.
        Me.rsm = __ctrl

            __ctrl.ID = A.M.A(23906)

        Me.__SetTraceData(New Object() {__ctrl, Nothing, 538, 83, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl((A.M.A(23893)))
        Me.__SetTraceData(New Object() {__ctrl, Nothing, 621, 6, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As Telerik.Web.UI.RadFormDecorator

        Dim __ctrl As Telerik.Web.UI.RadFormDecorator
        __ctrl = New Telerik.Web.UI.RadFormDecorator()
        Me.rfd = __ctrl

            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = A.M.A(23913)

        Me.__SetTraceData(New Object() {__ctrl, Nothing, 627, 52, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl((A.M.A(23920)))
        Me.__SetTraceData(New Object() {__ctrl, Nothing, 679, 21, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As System.Web.UI.WebControls.Label

        Dim __ctrl As System.Web.UI.WebControls.Label
        __ctrl = New System.Web.UI.WebControls.Label()
        Me.lbl1 = __ctrl

            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = A.M.A(23963)
            ' The label keeps no view state. Any text set from code is lost on postback unless it
            ' is set again on each request.
            __ctrl.EnableViewState = False
            __ctrl.Text = A.M.A(23972)
            __ctrl.Width = New System.Web.UI.WebControls.Unit(416, System.Web.UI.WebControls.UnitType.Pixel)

        Me.__SetTraceData(New Object() {__ctrl, Nothing, 700, 95, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl((A.M.A(23995)))
        Me.__SetTraceData(New Object() {__ctrl, Nothing, 795, 26, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As Telerik.Web.UI.RadComboBox

        Dim __ctrl As Telerik.Web.UI.RadComboBox
        __ctrl = New Telerik.Web.UI.RadComboBox()
        Me.cbWorkorder = __ctrl

            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = A.M.A(24048)
            ' The items are not kept in view state, so the list must be filled again on every
            ' request, including postbacks from the buttons.
            __ctrl.EnableViewState = False
            ' Sized as a percentage of the containing element, not in pixels.
            __ctrl.Width = New System.Web.UI.WebControls.Unit(75, System.Web.UI.WebControls.UnitType.Percentage)
            ' The list opens as soon as the page loads, and typed text selects the first item that
            ' matches.
            __ctrl.OpenDropDownOnLoad = True
            __ctrl.MarkFirstMatch = True

        Me.__SetTraceData(New Object() {__ctrl, Nothing, 821, 182, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl((A.M.A(24071)))
        Me.__SetTraceData(New Object() {__ctrl, Nothing, 1003, 128, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As System.Web.UI.WebControls.ImageButton

        Dim __ctrl As System.Web.UI.WebControls.ImageButton
        __ctrl = New System.Web.UI.WebControls.ImageButton()
        Me.btnCancel = __ctrl

            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = A.M.A(24329)
            __ctrl.ImageUrl = A.M.A(24348)
            __ctrl.AlternateText = A.M.A(24395)
            ' No validators run when this is clicked. Its behavior comes from the client script
            ' below, and no server Click handler is attached.
            __ctrl.CausesValidation = False
            __ctrl.OnClientClick = A.M.A(24408)

        Me.__SetTraceData(New Object() {__ctrl, Nothing, 1131, 181, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl((A.M.A(24439)))
        Me.__SetTraceData(New Object() {__ctrl, Nothing, 1312, 114, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As System.Web.UI.WebControls.ImageButton

        Dim __ctrl As System.Web.UI.WebControls.ImageButton
        __ctrl = New System.Web.UI.WebControls.ImageButton()
        Me.btnRefresh = __ctrl

            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = A.M.A(24669)
            __ctrl.ImageUrl = A.M.A(24690)
            __ctrl.AlternateText = A.M.A(24735)
            ' No server Click handler is attached here, so a click only posts the page back.
            __ctrl.CausesValidation = False

        Me.__SetTraceData(New Object() {__ctrl, Nothing, 1426, 150, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl((A.M.A(24750)))
        Me.__SetTraceData(New Object() {__ctrl, Nothing, 1576, 113, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As System.Web.UI.WebControls.ImageButton

        Dim __ctrl As System.Web.UI.WebControls.ImageButton
        __ctrl = New System.Web.UI.WebControls.ImageButton()
        Me.btnOK = __ctrl

            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = A.M.A(24978)
            __ctrl.ImageUrl = A.M.A(24989)
            __ctrl.AlternateText = A.M.A(25028)
            __ctrl.CausesValidation = False
            ' OK is the only button given a server Click handler in this tree.
            AddHandler __ctrl.Click, New System.Web.UI.ImageClickEventHandler(AddressOf Me.btnOK_Click)

        Me.__SetTraceData(New Object() {__ctrl, Nothing, 1689, 159, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control20() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl((A.M.A(25033)))
        Me.__SetTraceData(New Object() {__ctrl, Nothing, 1848, 34, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As System.Web.UI.HtmlControls.HtmlForm

        Dim __ctrl As System.Web.UI.HtmlControls.HtmlForm
        __ctrl = New System.Web.UI.HtmlControls.HtmlForm()
        Me.form1 = __ctrl

            __ctrl.ID = A.M.A(25102)
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl

             ' Controls render in the order they are added here. Moving a line moves that markup
             ' on the page.
             __parser.AddParsedSubObject(Me.__BuildControl__control6())

             __parser.AddParsedSubObject(Me.__BuildControl__control7())

             __parser.AddParsedSubObject(Me.__BuildControl__control8())

             __parser.AddParsedSubObject(Me.__BuildControl__control9())

             __parser.AddParsedSubObject(Me.__BuildControl__control10())

             __parser.AddParsedSubObject(Me.__BuildControl__control11())

             __parser.AddParsedSubObject(Me.__BuildControl__control12())

             __parser.AddParsedSubObject(Me.__BuildControl__control13())

             __parser.AddParsedSubObject(Me.__BuildControl__control14())

             __parser.AddParsedSubObject(Me.__BuildControl__control15())

             __parser.AddParsedSubObject(Me.__BuildControl__control16())

             __parser.AddParsedSubObject(Me.__BuildControl__control17())

             __parser.AddParsedSubObject(Me.__BuildControl__control18())

             __parser.AddParsedSubObject(Me.__BuildControl__control19())

             __parser.AddParsedSubObject(Me.__BuildControl__control20())

        Me.__SetTraceData(New Object() {__ctrl, Nothing, 500, 1389, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl((A.M.A(25113)))
        Me.__SetTraceData(New Object() {__ctrl, Nothing, 1889, 20, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlworkorderselector_aspx(ByVal __ctrl As workorderselector_aspx)

             ' Posted values are not checked against what was rendered. This lets a postback carry
             ' values the server did not emit.
             __ctrl.EnableEventValidation = False

            ' The culture is set before any child control is built.
            Me.InitializeCulture()

        Dim __parser As System.Web.UI.IParserAccessor = __ctrl

             __parser.AddParsedSubObject(Me.__BuildControl__control2())

             __parser.AddParsedSubObject(Me.__BuildControl__control1())

             __parser.AddParsedSubObject(Me.__BuildControl__control5())

             __parser.AddParsedSubObject(Me.__BuildControl__control4())

             __parser.AddParsedSubObject(Me.__BuildControl__control21())

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        ' Order matters. The resource pointer is set before the tree is built, and file
        ' dependencies are added after the tree exists.
        MyBase.FrameworkInitialize()

        Me.SetStringResourcePointer(__stringResources, 0)
        __BuildControlworkorderselector_aspx(Me)
        AddWrappedFileDependencies(__fileDependencies)

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' A fixed value for this type.
        Return 1900074567
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
