Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP

    ''' <summary>
    ''' Page class for ~/timezoneoffset.aspx. It builds the TimeZoneOffset control tree and wires
    ''' its OK button.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class timezoneoffset_aspx
        Inherits Global.TimeZoneOffset

        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/timezoneoffset.aspx"
            ' The dependency list is shared, so only the first instance builds it and later
            ' instances reuse it.
            If Not initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/timezoneoffset.aspx"
                dependencies(1) = "~/timezoneoffset.aspx.vb"
                fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' ScriptTimeout is in seconds, and 30000000 seconds is about 347 days.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildLiteral1() As LiteralControl
            Dim lit As New LiteralControl("")
            Return lit
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlTitle
            Dim pageTitle As New HtmlTitle()
            Return pageTitle
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim pageTitle As HtmlTitle = BuildTitle()
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(pageTitle)
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral2() As LiteralControl
            Dim lit As New LiteralControl("")
            Return lit
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral3() As LiteralControl
            Dim lit As New LiteralControl("")
            Return lit
        End Function

        ''' <summary>
        ''' The field is assigned before the other properties, so code-behind reaches this label
        ''' through lblTimeZoneOffset once the tree is built.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildLabel() As Label
            Dim lbl As New Label()
            lblTimeZoneOffset = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblTimeZoneOffset"
            lbl.Text = ""
            Return lbl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral4() As LiteralControl
            Dim lit As New LiteralControl("")
            Return lit
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTextBox() As TextBox
            Dim txt As New TextBox()
            edTimeZoneOffset = txt
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "edTimeZoneOffset"
            txt.Width = New Unit(70.0, UnitType.Pixel)
            Return txt
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral5() As LiteralControl
            Dim lit As New LiteralControl("")
            Return lit
        End Function

        ''' <summary>
        ''' Cancel skips validation and gets no server Click handler here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildCancelButton() As ImageButton
            Dim btn As New ImageButton()
            btnCancel = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btnCancel"
            btn.ImageUrl = ""
            btn.AlternateText = ""
            btn.CausesValidation = False
            btn.OnClientClick = ""
            Return btn
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral6() As LiteralControl
            Dim lit As New LiteralControl("")
            Return lit
        End Function

        ''' <summary>
        ''' OK skips validation and is the only control here wired to a server handler, btnOK_Click.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildOKButton() As ImageButton
            Dim btn As New ImageButton()
            btnOK = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btnOK"
            btn.ImageUrl = ""
            btn.AlternateText = ""
            btn.CausesValidation = False
            AddHandler btn.Click, AddressOf btnOK_Click
            Return btn
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral7() As LiteralControl
            Dim lit As New LiteralControl("")
            Return lit
        End Function

        ''' <summary>
        ''' Child order is render order: label, text box, Cancel, OK, with literal markup between
        ''' them.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildForm() As HtmlForm
            Dim frm As New HtmlForm()
            form1 = frm
            frm.ID = "form1"
            Dim parser As IParserAccessor = frm
            parser.AddParsedSubObject(BuildLiteral3())
            parser.AddParsedSubObject(BuildLabel())
            parser.AddParsedSubObject(BuildLiteral4())
            parser.AddParsedSubObject(BuildTextBox())
            parser.AddParsedSubObject(BuildLiteral5())
            parser.AddParsedSubObject(BuildCancelButton())
            parser.AddParsedSubObject(BuildLiteral6())
            parser.AddParsedSubObject(BuildOKButton())
            parser.AddParsedSubObject(BuildLiteral7())
            Return frm
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral8() As LiteralControl
            Dim lit As New LiteralControl("")
            Return lit
        End Function

        ''' <summary>
        ''' InitializeCulture runs before any control is created, so culture settings apply to the
        ''' whole tree.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal page As timezoneoffset_aspx)
            InitializeCulture()
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(BuildLiteral1())
            parser.AddParsedSubObject(BuildHead())
            parser.AddParsedSubObject(BuildLiteral2())
            parser.AddParsedSubObject(BuildForm())
            parser.AddParsedSubObject(BuildLiteral8())
        End Sub

        ''' <summary>
        ''' The tree is built right after base initialization. File dependencies are registered
        ''' next. Request.ValidateInput turns on validation of form, query string and cookie values
        ''' when they are read.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1818096963
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
