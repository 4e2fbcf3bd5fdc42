Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class dashboard_aspx
        Inherits Global.dashboard
        Implements System.Web.IHttpHandler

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

        Private Shared setTraceDataMethod As MethodInfo = LoadTraceHelper("")

        <DebuggerNonUserCode()>
        Private Function BuildLiteral1() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 249
            traceData(3) = 170
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        Private Shared Function LoadTraceHelper(ByVal helperName As String) As MethodInfo
            Dim helperType As Type = Type.GetType("", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            End If
            Return Nothing
        End Function

        Private Sub SetTraceData(ByVal data As Object())
            If setTraceDataMethod IsNot Nothing Then
                Dim result As Object = setTraceDataMethod.Invoke(Nothing, data)
            End If
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildLiteral2() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 453
            traceData(3) = 18
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlTitle
            Dim control As HtmlTitle = New HtmlTitle()
            Dim literal As LiteralControl = Me.BuildLiteral2()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(literal)
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 446
            traceData(3) = 33
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHead() As HtmlHead
            Dim control As HtmlHead = New HtmlHead("")
            Dim title As HtmlTitle = Me.BuildTitle()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(title)
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 419
            traceData(3) = 69
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral3() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 488
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral4() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 534
            traceData(3) = 6
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRsm() As RadScriptManager
            Dim control As RadScriptManager = New RadScriptManager()
            Me.rsm = control
            control.ID = ""
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 540
            traceData(3) = 83
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral5() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 623
            traceData(3) = 6
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildRfd() As RadFormDecorator
            Dim control As RadFormDecorator = New RadFormDecorator()
            Me.rfd = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = ""
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 629
            traceData(3) = 52
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral6() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 681
            traceData(3) = 21
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral7() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 791
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral8() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 868
            traceData(3) = 18
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildNewWoIcon(ByVal icon As RadButtonIcon)
            icon.PrimaryIconUrl = ""
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildBtnNewWo() As RadButton
            Dim control As RadButton = New RadButton()
            Me.btnNewWo = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = ""
            control.Text = ""
            Me.BuildNewWoIcon(control.Icon)
            AddHandler control.Click, AddressOf Me.btnNewWo_Click
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 886
            traceData(3) = 223
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral9() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1109
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDivNewWoButton() As HtmlGenericControl
            Dim control As HtmlGenericControl = New HtmlGenericControl("")
            Me.divNewWoButton = control
            control.ID = ""
            CType(control, IAttributeAccessor).SetAttribute("", "")
            Dim literalBefore As LiteralControl = Me.BuildLiteral8()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(literalBefore)
            Dim button As RadButton = Me.BuildBtnNewWo()
            parser.AddParsedSubObject(button)
            Dim literalAfter As LiteralControl = Me.BuildLiteral9()
            parser.AddParsedSubObject(literalAfter)
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 805
            traceData(3) = 324
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral10() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1129
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral11() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1210
            traceData(3) = 18
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildNewClientIcon(ByVal icon As RadButtonIcon)
            icon.PrimaryIconUrl = ""
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildBtnNewClient() As RadButton
            Dim control As RadButton = New RadButton()
            Me.btnNewClient = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = ""
            control.Text = ""
            Me.BuildNewClientIcon(control.Icon)
            AddHandler control.Click, AddressOf Me.btnNewClient_Click
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1228
            traceData(3) = 228
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral12() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1456
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDivNewClientButton() As HtmlGenericControl
            Dim control As HtmlGenericControl = New HtmlGenericControl("")
            Me.divNewClientButton = control
            control.ID = ""
            CType(control, IAttributeAccessor).SetAttribute("", "")
            Dim literalBefore As LiteralControl = Me.BuildLiteral11()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(literalBefore)
            Dim button As RadButton = Me.BuildBtnNewClient()
            parser.AddParsedSubObject(button)
            Dim literalAfter As LiteralControl = Me.BuildLiteral12()
            parser.AddParsedSubObject(literalAfter)
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1143
            traceData(3) = 333
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral13() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1476
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral14() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1549
            traceData(3) = 18
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildRefreshIcon(ByVal icon As RadButtonIcon)
            icon.PrimaryIconUrl = ""
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildBtnRefresh() As RadButton
            Dim control As RadButton = New RadButton()
            Me.btnRefresh = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = ""
            control.Text = ""
            Me.BuildRefreshIcon(control.Icon)
            AddHandler control.Click, AddressOf Me.btnRefresh_Click
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1567
            traceData(3) = 238
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral15() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1805
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDivRefresh() As HtmlGenericControl
            Dim control As HtmlGenericControl = New HtmlGenericControl("")
            Me.divRefresh = control
            control.ID = ""
            CType(control, IAttributeAccessor).SetAttribute("", "")
            Dim literalBefore As LiteralControl = Me.BuildLiteral14()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(literalBefore)
            Dim button As RadButton = Me.BuildBtnRefresh()
            parser.AddParsedSubObject(button)
            Dim literalAfter As LiteralControl = Me.BuildLiteral15()
            parser.AddParsedSubObject(literalAfter)
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1490
            traceData(3) = 335
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral16() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1825
            traceData(3) = 10
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDivControls() As HtmlGenericControl
            Dim control As HtmlGenericControl = New HtmlGenericControl("")
            Me.divControls = control
            control.ID = ""
            CType(control, IAttributeAccessor).SetAttribute("", "")
            CType(control, IAttributeAccessor).SetAttribute("", "")
            Dim literal1 As LiteralControl = Me.BuildLiteral7()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(literal1)
            Dim newWoDiv As HtmlGenericControl = Me.BuildDivNewWoButton()
            parser.AddParsedSubObject(newWoDiv)
            Dim literal2 As LiteralControl = Me.BuildLiteral10()
            parser.AddParsedSubObject(literal2)
            Dim newClientDiv As HtmlGenericControl = Me.BuildDivNewClientButton()
            parser.AddParsedSubObject(newClientDiv)
            Dim literal3 As LiteralControl = Me.BuildLiteral13()
            parser.AddParsedSubObject(literal3)
            Dim refreshDiv As HtmlGenericControl = Me.BuildDivRefresh()
            parser.AddParsedSubObject(refreshDiv)
            Dim literal4 As LiteralControl = Me.BuildLiteral16()
            parser.AddParsedSubObject(literal4)
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 702
            traceData(3) = 1139
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral17() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1841
            traceData(3) = 10
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral18() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1888
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLitMy() As Literal
            Dim control As Literal = New Literal()
            Me.litMy = control
            control.ID = ""
            control.Mode = LiteralMode.PassThrough
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1902
            traceData(3) = 72
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral19() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1974
            traceData(3) = 10
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildPnlMy() As Panel
            Dim control As Panel = New Panel()
            Me.pnlMy = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = ""
            Dim literalBefore As LiteralControl = Me.BuildLiteral18()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(literalBefore)
            Dim newsLiteral As Literal = Me.BuildLitMy()
            parser.AddParsedSubObject(newsLiteral)
            Dim literalAfter As LiteralControl = Me.BuildLiteral19()
            parser.AddParsedSubObject(literalAfter)
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1851
            traceData(3) = 145
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral20() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 1996
            traceData(3) = 10
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral21() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 2048
            traceData(3) = 14
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLitCompany() As Literal
            Dim control As Literal = New Literal()
            Me.litCompany = control
            control.ID = ""
            control.Mode = LiteralMode.PassThrough
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 2062
            traceData(3) = 77
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral22() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 2139
            traceData(3) = 10
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildPnlCompany() As Panel
            Dim control As Panel = New Panel()
            Me.pnlCompany = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = ""
            Dim literalBefore As LiteralControl = Me.BuildLiteral21()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(literalBefore)
            Dim newsLiteral As Literal = Me.BuildLitCompany()
            parser.AddParsedSubObject(newsLiteral)
            Dim literalAfter As LiteralControl = Me.BuildLiteral22()
            parser.AddParsedSubObject(literalAfter)
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 2006
            traceData(3) = 155
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral23() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 2161
            traceData(3) = 18
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildForm1() As HtmlForm
            Dim control As HtmlForm = New HtmlForm()
            Me.form1 = control
            control.ID = ""
            Dim literal1 As LiteralControl = Me.BuildLiteral4()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(literal1)
            Dim scriptManager As RadScriptManager = Me.BuildRsm()
            parser.AddParsedSubObject(scriptManager)
            Dim literal2 As LiteralControl = Me.BuildLiteral5()
            parser.AddParsedSubObject(literal2)
            Dim formDecorator As RadFormDecorator = Me.BuildRfd()
            parser.AddParsedSubObject(formDecorator)
            Dim literal3 As LiteralControl = Me.BuildLiteral6()
            parser.AddParsedSubObject(literal3)
            Dim controlsDiv As HtmlGenericControl = Me.BuildDivControls()
            parser.AddParsedSubObject(controlsDiv)
            Dim literal4 As LiteralControl = Me.BuildLiteral17()
            parser.AddParsedSubObject(literal4)
            Dim myPanel As Panel = Me.BuildPnlMy()
            parser.AddParsedSubObject(myPanel)
            Dim literal5 As LiteralControl = Me.BuildLiteral20()
            parser.AddParsedSubObject(literal5)
            Dim companyPanel As Panel = Me.BuildPnlCompany()
            parser.AddParsedSubObject(companyPanel)
            Dim literal6 As LiteralControl = Me.BuildLiteral23()
            parser.AddParsedSubObject(literal6)
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 502
            traceData(3) = 1684
            traceData(4) = False
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral24() As LiteralControl
            Dim control As LiteralControl = New LiteralControl("")
            Dim traceData(4) As Object
            traceData(0) = control
            traceData(2) = 2186
            traceData(3) = 20
            traceData(4) = True
            Me.SetTraceData(traceData)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildTree(ByVal page As dashboard_aspx)
            page.EnableEventValidation = False
            Me.InitializeCulture()
            Dim literal1 As LiteralControl = Me.BuildLiteral1()
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(literal1)
            Dim head As HtmlHead = Me.BuildHead()
            parser.AddParsedSubObject(head)
            Dim literal2 As LiteralControl = Me.BuildLiteral3()
            parser.AddParsedSubObject(literal2)
            Dim form As HtmlForm = Me.BuildForm1()
            parser.AddParsedSubObject(form)
            Dim literal3 As LiteralControl = Me.BuildLiteral24()
            parser.AddParsedSubObject(literal3)
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.BuildTree(Me)
            Me.AddWrappedFileDependencies(fileDependencies)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1017993501
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
