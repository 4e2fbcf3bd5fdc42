Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports GARRATO.GarroNex.BLL


Public Class GlobalSet
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''cbrpts control.
    '''</summary>
    Protected WithEvents cbrpts As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''edCSRText control.
    '''</summary>
    Protected WithEvents edCSRText As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ckWoWiki control.
    '''</summary>
    Protected WithEvents ckWoWiki As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''btnSave control.
    '''</summary>
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm


    Protected Sub Page_Init()
        ' Page_Init runs before Page_Load, so a refused request never reaches the save branch
        ' below. Client and head office accounts are refused whatever their rights level on
        ' service work orders.
        If Util.CurrentUser.IsClientOrHeadOfficeAccount OrElse AyaBizUtils.Right(ServiceWorkorderBase.AyaTypeId) < 3 Then Util.Denied(Context)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Title = ALoc.Administration

        ' The first request only fills and shows the form. Every postback saves all three
        ' settings, not just a click on btnSave.
        If Not Me.IsPostBack Then
            ' The default entry goes first, with Guid.Empty as its value, ahead of every report
            ' from the pick list.
            Me.cbrpts.Items.Add(New ListItem(ALoc.DefaultItem, Guid.Empty.ToString))
            Dim pl As ReportPickList = ReportPickList.GetList(WorkorderServiceList.ReportKey, WorkorderServiceDetailedReportData.ReportKey, False)
            For Each rp As ReportPickList.ReportPickListInfo In pl
                ' Inactive reports are never offered, so only active ones can be chosen and saved.
                If rp.Active Then
                    Me.cbrpts.Items.Add(New ListItem(rp.Name, rp.ID.ToString))
                End If
            Next
            ' This must come after the fill loop, because the stored ID is matched against the
            ' items already added.
            Me.cbrpts.SelectedValue = Util.IntegrationData.ClientWorkorderReportID.ToString
            Me.edCSRText.Text = Util.IntegrationData.CSRInfoText
            Me.ckWoWiki.Checked = Util.IntegrationData.ClientViewWorkorderWiki
        Else
            ' By Load, the controls already hold the posted values, so these lines read what the
            ' administrator submitted.
            Util.IntegrationData.ClientWorkorderReportID = Util.ComboValue(Me.cbrpts)
            Util.IntegrationData.CSRInfoText = Me.edCSRText.Text
            ' An unchecked box posts nothing, which leaves Checked False. Clearing the box
            ' therefore turns wiki viewing off.
            Util.IntegrationData.ClientViewWorkorderWiki = Me.ckWoWiki.Checked
            ' All three values are set before this single save, so they are stored together.
            Util.SaveIntegrationData()
            ' Writing during Load puts this text in the response ahead of the page markup.
            Response.Write(ALoc.Done)
        End If

    End Sub

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

End Class

Namespace ASP

    ''' <summary>
    ''' This page class builds the control tree for the markup and binds it to the GlobalSet fields
    ''' and handlers.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class globalset_aspx
        Inherits Global.GlobalSet
        Implements System.Web.IHttpHandler

        ''' <summary>
        ''' Shared, so the file dependency list is built once, by the first instance, and reused by
        ''' later ones.
        ''' </summary>
        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Admin/GlobalSet.aspx"
            If Not initialized Then
                ' Dim with upper bound 1 gives two slots: one for the markup file and one for the
                ' code-behind file.
                Dim dependencies(1) As String
                dependencies(0) = "~/Admin/GlobalSet.aspx"
                dependencies(1) = "~/Admin/GlobalSet.aspx.vb"
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        Private Shared instrumentationMethod As System.Reflection.MethodInfo = GetInstrumentationMethod("")

        <DebuggerNonUserCode()>
        Private Function BuildLiteral1() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            ' Upper bound 4 gives five slots. Slot 1 is never set, so it stays Nothing when passed
            ' on.
            Dim info(4) As Object
            info(0) = c
            info(2) = 157
            info(3) = 172
            info(4) = True
            Me.Instrument(info)
            Return c
        End Function

        Private Shared Function GetInstrumentationMethod(ByVal methodName As String) As System.Reflection.MethodInfo
            Dim t As Type = Type.GetType("", False, False)
            If t IsNot Nothing Then
                Return t.GetMethod(methodName)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' This does nothing when no method was resolved, so the Build functions work the same
        ''' either way.
        ''' </summary>
        Private Sub Instrument(ByVal args As Object())
            If instrumentationMethod IsNot Nothing Then
                instrumentationMethod.Invoke(Nothing, args)
            End If
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildTitleLiteral() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim info(4) As Object
            info(0) = c
            info(2) = 363
            info(3) = 13
            info(4) = True
            Me.Instrument(info)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitle() As System.Web.UI.HtmlControls.HtmlTitle
            Dim c As New System.Web.UI.HtmlControls.HtmlTitle()
            Dim literal As System.Web.UI.LiteralControl = BuildTitleLiteral()
            Dim parser As System.Web.UI.IParserAccessor = c
            parser.AddParsedSubObject(literal)
            Dim info(4) As Object
            info(0) = c
            info(2) = 356
            info(3) = 28
            info(4) = False
            Me.Instrument(info)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHead() As System.Web.UI.HtmlControls.HtmlHead
            Dim c As New System.Web.UI.HtmlControls.HtmlHead("head")
            Dim title As System.Web.UI.HtmlControls.HtmlTitle = BuildTitle()
            Dim parser As System.Web.UI.IParserAccessor = c
            parser.AddParsedSubObject(title)
            Dim info(4) As Object
            info(0) = c
            info(2) = 329
            info(3) = 64
            info(4) = False
            Me.Instrument(info)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral2() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim info(4) As Object
            info(0) = c
            info(2) = 393
            info(3) = 14
            info(4) = True
            Me.Instrument(info)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral3() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim info(4) As Object
            info(0) = c
            info(2) = 439
            info(3) = 102
            info(4) = True
            Me.Instrument(info)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildCbrpts() As System.Web.UI.WebControls.DropDownList
            Dim c As New System.Web.UI.WebControls.DropDownList()
            ' Assigning the field here makes the cbrpts used in Page_Load this same instance.
            cbrpts = c
            ' The skin is applied before the properties below are set, so explicit settings win
            ' over skin values.
            c.ApplyStyleSheetSkin(Me)
            c.ID = "cbrpts"
            Dim info(4) As Object
            info(0) = c
            info(2) = 541
            info(3) = 78
            info(4) = False
            Me.Instrument(info)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral4() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim info(4) As Object
            info(0) = c
            info(2) = 619
            info(3) = 127
            info(4) = True
            Me.Instrument(info)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildEdCSRText() As System.Web.UI.WebControls.TextBox
            Dim c As New System.Web.UI.WebControls.TextBox()
            edCSRText = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = "edCSRText"
            c.Width = New System.Web.UI.WebControls.Unit(100.0R, System.Web.UI.WebControls.UnitType.Percentage)
            ' The text is not kept in view state. After a postback it comes from the posted form;
            ' on first load it comes from Page_Load.
            c.EnableViewState = False
            ' Twenty rows in multi-line mode give room for the customer service information text.
            c.Rows = 20
            c.TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine
            Dim info(4) As Object
            info(0) = c
            info(2) = 746
            info(3) = 142
            info(4) = False
            Me.Instrument(info)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral5() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim info(4) As Object
            info(0) = c
            info(2) = 888
            info(3) = 86
            info(4) = True
            Me.Instrument(info)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildCkWoWiki() As System.Web.UI.WebControls.CheckBox
            Dim c As New System.Web.UI.WebControls.CheckBox()
            ckWoWiki = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = "ckWoWiki"
            c.Text = ""
            Dim info(4) As Object
            info(0) = c
            info(2) = 974
            info(3) = 96
            info(4) = False
            Me.Instrument(info)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral6() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim info(4) As Object
            info(0) = c
            info(2) = 1070
            info(3) = 72
            info(4) = True
            Me.Instrument(info)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBtnSave() As System.Web.UI.WebControls.Button
            Dim c As New System.Web.UI.WebControls.Button()
            btnSave = c
            c.ApplyStyleSheetSkin(Me)
            c.ID = "btnSave"
            c.Text = ""
            Dim info(4) As Object
            info(0) = c
            info(2) = 1142
            info(3) = 54
            info(4) = False
            Me.Instrument(info)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral7() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim info(4) As Object
            info(0) = c
            info(2) = 1196
            info(3) = 12
            info(4) = True
            Me.Instrument(info)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildForm1() As System.Web.UI.HtmlControls.HtmlForm
            Dim c As New System.Web.UI.HtmlControls.HtmlForm()
            form1 = c
            c.ID = "form1"
            ' Children are added in render order: intro text, report list, text box, wiki checkbox
            ' and save button, each followed by its literal. Reordering these calls reorders the
            ' page.
            Dim literal3 As System.Web.UI.LiteralControl = BuildLiteral3()
            Dim parser As System.Web.UI.IParserAccessor = c
            parser.AddParsedSubObject(literal3)
            Dim reportList As System.Web.UI.WebControls.DropDownList = BuildCbrpts()
            parser.AddParsedSubObject(reportList)
            Dim literal4 As System.Web.UI.LiteralControl = BuildLiteral4()
            parser.AddParsedSubObject(literal4)
            Dim csrText As System.Web.UI.WebControls.TextBox = BuildEdCSRText()
            parser.AddParsedSubObject(csrText)
            Dim literal5 As System.Web.UI.LiteralControl = BuildLiteral5()
            parser.AddParsedSubObject(literal5)
            Dim wikiCheck As System.Web.UI.WebControls.CheckBox = BuildCkWoWiki()
            parser.AddParsedSubObject(wikiCheck)
            Dim literal6 As System.Web.UI.LiteralControl = BuildLiteral6()
            parser.AddParsedSubObject(literal6)
            Dim saveButton As System.Web.UI.WebControls.Button = BuildBtnSave()
            parser.AddParsedSubObject(saveButton)
            Dim literal7 As System.Web.UI.LiteralControl = BuildLiteral7()
            parser.AddParsedSubObject(literal7)
            Dim info(4) As Object
            info(0) = c
            info(2) = 407
            info(3) = 808
            info(4) = False
            Me.Instrument(info)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLiteral8() As System.Web.UI.LiteralControl
            Dim c As New System.Web.UI.LiteralControl("")
            Dim info(4) As Object
            info(0) = c
            info(2) = 1215
            info(3) = 20
            info(4) = True
            Me.Instrument(info)
            Return c
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal page As globalset_aspx)
            page.EnableEventValidation = False
            ' Culture is set up before any child control is built.
            InitializeCulture()
            Dim literal1 As System.Web.UI.LiteralControl = Me.BuildLiteral1()
            Dim parser As System.Web.UI.IParserAccessor = page
            parser.AddParsedSubObject(literal1)
            ' The head must be in the tree for Page_Load to set Me.Title.
            Dim head As System.Web.UI.HtmlControls.HtmlHead = BuildHead()
            parser.AddParsedSubObject(head)
            Dim literal2 As System.Web.UI.LiteralControl = BuildLiteral2()
            parser.AddParsedSubObject(literal2)
            Dim form As System.Web.UI.HtmlControls.HtmlForm = BuildForm1()
            parser.AddParsedSubObject(form)
            Dim literal8 As System.Web.UI.LiteralControl = BuildLiteral8()
            parser.AddParsedSubObject(literal8)
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base setup runs first, then the tree is built, and only then are the file
            ' dependencies registered.
            MyBase.FrameworkInitialize()
            Me.BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1776824225
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
