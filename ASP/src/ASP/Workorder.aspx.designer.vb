Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class workordernew_aspx
        Inherits WorkorderNew

        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = ""
            If Not initialized Then
                Dim dependencies(1) As String
                dependencies(0) = ""
                dependencies(1) = ""
                fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildLiteral1() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlTitle
            Dim title As New HtmlTitle()
            Return title
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim title As HtmlTitle = BuildTitle()
            Dim parser As IParserAccessor = CType(head, IParserAccessor)
            parser.AddParsedSubObject(title)
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral2() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral3() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildScriptManager() As RadScriptManager
            Dim manager As New RadScriptManager()
            rsm = manager
            manager.ID = "rsm"
            Return manager
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral4() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormDecorator() As RadFormDecorator
            Dim decorator As New RadFormDecorator()
            rfd = decorator
            decorator.ApplyStyleSheetSkin(Me)
            decorator.ID = "rfd"
            Return decorator
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral5() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBtnClient() As Label
            Dim lbl As New Label()
            btnClient = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "btnClient"
            lbl.EnableViewState = False
            lbl.Text = ""
            lbl.Width = New Unit(416.0, UnitType.Pixel)
            Return lbl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral6() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildCbClient() As RadComboBox
            Dim combo As New RadComboBox()
            cbClient = combo
            combo.ApplyStyleSheetSkin(Me)
            combo.ID = "cbClient"
            combo.EnableViewState = True
            combo.Width = New Unit(416.0, UnitType.Pixel)
            combo.AutoPostBack = True
            combo.MarkFirstMatch = True
            Return combo
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral7() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdSearch() As TextBox
            Dim txt As New TextBox()
            edSearch = txt
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "edSearch"
            txt.Width = New Unit(390.0, UnitType.Pixel)
            Return txt
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral8() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBtnSearch() As ImageButton
            Dim btn As New ImageButton()
            btnSearch = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btnSearch"
            btn.ImageUrl = ""
            btn.AlternateText = ""
            btn.CausesValidation = False
            AddHandler btn.Click, AddressOf Me.btnSearch_Click
            Return btn
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral9() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLblTemplate() As Label
            Dim lbl As New Label()
            lblTemplate = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblTemplate"
            lbl.EnableViewState = False
            lbl.Text = ""
            lbl.Width = New Unit(416.0, UnitType.Pixel)
            Return lbl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral10() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildCbTemplates() As RadComboBox
            Dim combo As New RadComboBox()
            cbTemplates = combo
            combo.ApplyStyleSheetSkin(Me)
            combo.ID = "cbTemplates"
            combo.EnableViewState = False
            combo.Width = New Unit(416.0, UnitType.Pixel)
            combo.MarkFirstMatch = True
            Return combo
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral11() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBtnCancel() As ImageButton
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
        Private Function BuildLiteral12() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBtnRefresh() As ImageButton
            Dim btn As New ImageButton()
            btnRefresh = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btnRefresh"
            btn.ImageUrl = ""
            btn.AlternateText = ""
            btn.CausesValidation = False
            Return btn
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral13() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBtnOK() As ImageButton
            Dim btn As New ImageButton()
            btnOK = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btnOK"
            btn.ImageUrl = ""
            btn.AlternateText = ""
            btn.CausesValidation = False
            AddHandler btn.Click, AddressOf Me.btnOK_Click
            Return btn
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral14() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildForm() As HtmlForm
            Dim frm As New HtmlForm()
            form1 = frm
            frm.ID = "form1"
            Dim literal3 As LiteralControl = BuildLiteral3()
            Dim parser As IParserAccessor = CType(frm, IParserAccessor)
            parser.AddParsedSubObject(literal3)
            Dim manager As RadScriptManager = BuildScriptManager()
            parser.AddParsedSubObject(manager)
            Dim literal4 As LiteralControl = BuildLiteral4()
            parser.AddParsedSubObject(literal4)
            Dim decorator As RadFormDecorator = BuildFormDecorator()
            parser.AddParsedSubObject(decorator)
            Dim literal5 As LiteralControl = BuildLiteral5()
            parser.AddParsedSubObject(literal5)
            Dim clientLabel As Label = BuildBtnClient()
            parser.AddParsedSubObject(clientLabel)
            Dim literal6 As LiteralControl = BuildLiteral6()
            parser.AddParsedSubObject(literal6)
            Dim clientCombo As RadComboBox = BuildCbClient()
            parser.AddParsedSubObject(clientCombo)
            Dim literal7 As LiteralControl = BuildLiteral7()
            parser.AddParsedSubObject(literal7)
            Dim searchBox As TextBox = BuildEdSearch()
            parser.AddParsedSubObject(searchBox)
            Dim literal8 As LiteralControl = BuildLiteral8()
            parser.AddParsedSubObject(literal8)
            Dim searchButton As ImageButton = BuildBtnSearch()
            parser.AddParsedSubObject(searchButton)
            Dim literal9 As LiteralControl = BuildLiteral9()
            parser.AddParsedSubObject(literal9)
            Dim templateLabel As Label = BuildLblTemplate()
            parser.AddParsedSubObject(templateLabel)
            Dim literal10 As LiteralControl = BuildLiteral10()
            parser.AddParsedSubObject(literal10)
            Dim templatesCombo As RadComboBox = BuildCbTemplates()
            parser.AddParsedSubObject(templatesCombo)
            Dim literal11 As LiteralControl = BuildLiteral11()
            parser.AddParsedSubObject(literal11)
            Dim cancelButton As ImageButton = BuildBtnCancel()
            parser.AddParsedSubObject(cancelButton)
            Dim literal12 As LiteralControl = BuildLiteral12()
            parser.AddParsedSubObject(literal12)
            Dim refreshButton As ImageButton = BuildBtnRefresh()
            parser.AddParsedSubObject(refreshButton)
            Dim literal13 As LiteralControl = BuildLiteral13()
            parser.AddParsedSubObject(literal13)
            Dim okButton As ImageButton = BuildBtnOK()
            parser.AddParsedSubObject(okButton)
            Dim literal14 As LiteralControl = BuildLiteral14()
            parser.AddParsedSubObject(literal14)
            Return frm
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral15() As LiteralControl
            Dim literal As New LiteralControl("")
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal ctrl As workordernew_aspx)
            ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            Dim literal1 As LiteralControl = BuildLiteral1()
            Dim parser As IParserAccessor = CType(ctrl, IParserAccessor)
            parser.AddParsedSubObject(literal1)
            Dim head As HtmlHead = BuildHead()
            parser.AddParsedSubObject(head)
            Dim literal2 As LiteralControl = BuildLiteral2()
            parser.AddParsedSubObject(literal2)
            Dim frm As HtmlForm = BuildForm()
            parser.AddParsedSubObject(frm)
            Dim literal15 As LiteralControl = BuildLiteral15()
            parser.AddParsedSubObject(literal15)
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.BuildControlTree(Me)
            Me.AddWrappedFileDependencies(fileDependencies)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1218741784
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
