' Builds the server control tree of the report page on top of ReportView. The tree is a head with
' a title and form1 holding a report toolbar, a top label, a report viewer and a sigdiv container
' with signature labels and Cancel and OK image buttons. Each builder creates one control, stores
' it in its member field, applies the skin and sets its ID. BuildForm1 and BuildSigDiv then add
' these controls in render order. The toolbar is tied to the viewer only when its DataBinding
' event fires, and dependency setup uses the same once-per-type shared fields.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports DevExpress.XtraReports.Web

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class reportview_aspx
        Inherits ReportView

        ''' <summary>
        ''' Shared across instances, so only the first construction wraps the dependency list and
        ''' later ones reuse fileDependencies.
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
            ' Set on every construction, not just the first.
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
            Dim parser As IParserAccessor = pageTitle
            parser.AddParsedSubObject(literal)
            Return pageTitle
        End Function

        Private Function BuildHeadLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("")
            Dim pageTitle As HtmlTitle = BuildTitle()
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(pageTitle)
            ' The title is added before this literal, so it renders first inside the head.
            Dim literal As LiteralControl = BuildHeadLiteral()
            parser.AddParsedSubObject(literal)
            Return head
        End Function

        Private Function BuildBodyStartLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildFormStartLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildReportToolbar1() As ReportToolbar
            Dim toolbar As New ReportToolbar()
            ReportToolbar1 = toolbar
            ' The page's style sheet skin is applied before the explicit settings below, so those
            ' settings take precedence over any skin value.
            toolbar.ApplyStyleSheetSkin(Me)
            toolbar.ID = "ReportToolbar1"
            ' The viewer link waits for data binding because BuildForm1 creates the toolbar before
            ' the viewer, so ReportViewer1 is not yet set at this point.
            AddHandler toolbar.DataBinding, AddressOf __DataBindingReportToolbar1
            Return toolbar
        End Function

        ''' <summary>
        ''' Runs only when data binding reaches the toolbar; without a DataBind call, the toolbar is
        ''' never connected to ReportViewer1.
        ''' </summary>
        Public Sub __DataBindingReportToolbar1(sender As Object, e As EventArgs)
            Dim toolbar As ReportToolbar = CType(sender, ReportToolbar)
            Dim bindingContainer As Page = CType(CObj(toolbar.BindingContainer), Page)
            ' Points the toolbar at the viewer built by BuildReportViewer1, so the toolbar's
            ' commands act on that viewer's report.
            toolbar.ReportViewer = ReportViewer1
        End Sub

        Private Function BuildAfterToolbarLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildLblSignTitleTop() As Label
            Dim lbl As New Label()
            ' Stored in lblSignTitleTop so page code can reach the label without a control lookup.
            lblSignTitleTop = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblSignTitleTop"
            lbl.Text = ""
            Return lbl
        End Function

        Private Function BuildAfterSignTitleTopLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildReportViewer1() As ReportViewer
            Dim viewer As New ReportViewer()
            ' This is the field the toolbar's DataBinding handler reads, so it must be assigned
            ' before data binding runs.
            ReportViewer1 = viewer
            viewer.ApplyStyleSheetSkin(Me)
            viewer.ID = "ReportViewer1"
            Return viewer
        End Function

        Private Function BuildAfterViewerLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildSigDivStartLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildLblSignTitle() As Label
            Dim lbl As New Label()
            lblSignTitle = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblSignTitle"
            lbl.Text = ""
            Return lbl
        End Function

        Private Function BuildAfterSignTitleLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildLblSignHeader() As Label
            Dim lbl As New Label()
            lblSignHeader = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblSignHeader"
            lbl.Text = ""
            ' FontUnit.Smaller renders the text one size below the surrounding text, which sets
            ' the header apart from the title label.
            lbl.Font.Size = FontUnit.Smaller
            Return lbl
        End Function

        Private Function BuildAfterSignHeaderLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildBtnCancel() As ImageButton
            Dim btn As New ImageButton()
            btnCancel = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btnCancel"
            btn.ImageUrl = ""
            btn.AlternateText = ""
            ' Clicking Cancel posts back without running the page validators.
            btn.CausesValidation = False
            ' This client script runs in the browser before the postback is sent.
            btn.OnClientClick = ""
            Return btn
        End Function

        Private Function BuildAfterCancelLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildBtnOK() As ImageButton
            Dim btn As New ImageButton()
            btnOK = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btnOK"
            btn.ImageUrl = ""
            btn.AlternateText = ""
            ' OK also skips validation, so a click posts back even when validators on the page
            ' would fail.
            btn.CausesValidation = False
            Return btn
        End Function

        Private Function BuildAfterOKLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildLblSignFooter() As Label
            Dim lbl As New Label()
            lblSignFooter = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblSignFooter"
            lbl.Text = ""
            ' Uses the same reduced size as lblSignHeader.
            lbl.Font.Size = FontUnit.Smaller
            Return lbl
        End Function

        Private Function BuildSigDivEndLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildSigDiv() As HtmlGenericControl
            ' The tag name passed here decides which HTML element sigdiv renders as.
            Dim div As New HtmlGenericControl("")
            sigdiv = div
            div.ID = "sigdiv"
            ' The attribute is set through IAttributeAccessor, so it is written onto the rendered
            ' element.
            CType(div, IAttributeAccessor).SetAttribute("", "")
            Dim parser As IParserAccessor = div
            ' Container children render in this order: title label, header label, Cancel, OK and
            ' footer label, each followed by its literal.
            parser.AddParsedSubObject(BuildSigDivStartLiteral())
            parser.AddParsedSubObject(BuildLblSignTitle())
            parser.AddParsedSubObject(BuildAfterSignTitleLiteral())
            parser.AddParsedSubObject(BuildLblSignHeader())
            parser.AddParsedSubObject(BuildAfterSignHeaderLiteral())
            parser.AddParsedSubObject(BuildBtnCancel())
            parser.AddParsedSubObject(BuildAfterCancelLiteral())
            parser.AddParsedSubObject(BuildBtnOK())
            parser.AddParsedSubObject(BuildAfterOKLiteral())
            parser.AddParsedSubObject(BuildLblSignFooter())
            parser.AddParsedSubObject(BuildSigDivEndLiteral())
            Return div
        End Function

        Private Function BuildFormEndLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Function BuildForm1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim parser As IParserAccessor = form
            ' Form content renders in this order: toolbar, top title label, viewer, then the
            ' signature container.
            parser.AddParsedSubObject(BuildFormStartLiteral())
            parser.AddParsedSubObject(BuildReportToolbar1())
            parser.AddParsedSubObject(BuildAfterToolbarLiteral())
            parser.AddParsedSubObject(BuildLblSignTitleTop())
            parser.AddParsedSubObject(BuildAfterSignTitleTopLiteral())
            parser.AddParsedSubObject(BuildReportViewer1())
            parser.AddParsedSubObject(BuildAfterViewerLiteral())
            parser.AddParsedSubObject(BuildSigDiv())
            parser.AddParsedSubObject(BuildFormEndLiteral())
            Return form
        End Function

        Private Function BuildDocumentEndLiteral() As LiteralControl
            Return New LiteralControl("")
        End Function

        Private Sub BuildControlTree(ctrl As reportview_aspx)
            ' Event validation is disabled before children are added, so posted values are not
            ' checked against what was rendered.
            ctrl.EnableEventValidation = False
            ' Culture is initialized before the children are built, so every control below sees
            ' it.
            InitializeCulture()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(BuildDocumentStartLiteral())
            parser.AddParsedSubObject(BuildHead())
            parser.AddParsedSubObject(BuildBodyStartLiteral())
            parser.AddParsedSubObject(BuildForm1())
            parser.AddParsedSubObject(BuildDocumentEndLiteral())
        End Sub

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            ' Registers the list that the constructor stored in the shared field.
            AddWrappedFileDependencies(fileDependencies)
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed value for this page type rather than a computed hash.
            Return 1455866073
        End Function

        Public Overrides Sub ProcessRequest(context As HttpContext)
            ' Request handling is left entirely to ReportView.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
