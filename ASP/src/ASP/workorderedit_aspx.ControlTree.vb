Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
Partial Public Class workorderedit_aspx
    Inherits Global.WorkorderEdit
    Implements System.Web.IHttpHandler

    ''' <summary>
    ''' Assembles the server control tree for the work-order edit page. FrameworkInitialize calls
    ''' BuildControlTree, which sets the master page, turns off event validation and registers
    ''' BuildContentTemplate as a content template. When that template is instantiated, it adds the
    ''' form controls, the items grid, the tab strip, the RadMultiPage, the time view and the
    ''' calendar to its container in markup order. Each Build function shown here creates one
    ''' control, stores it in the matching page field if there is one, adds its children through
    ''' IParserAccessor.AddParsedSubObject, records trace data and returns the control so its caller
    ''' can attach it. The shared fm value is passed to AddWrappedFileDependencies once the tree
    ''' exists.
    ''' </summary>
    Private Shared fm As Object

    ''' <summary>
    ''' Creates page view pv9 and fills it with an opening literal, the panel from
    ''' __BuildControlospanel and a closing literal, and the three AddParsedSubObject calls fix
    ''' their render order. The skin is applied before the ID and children are set, so anything set
    ''' explicitly afterwards wins over the skin's values.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControlPv9() As Global.Telerik.Web.UI.RadPageView
        Dim control As Global.Telerik.Web.UI.RadPageView = New Global.Telerik.Web.UI.RadPageView()
        pv9 = control
        control.ApplyStyleSheetSkin(Me)
        ' The ID comes from Global.A.M.A with an integer key, so FindControl and client-side
        ' lookups must use whatever that call returns.
        control.ID = Global.A.M.A(90514)
        Dim openingLiteral As LiteralControl = __BuildControlLiteral3()
        Dim parser As IParserAccessor = control
        parser.AddParsedSubObject(openingLiteral)
        Dim panel As Panel = __BuildControlospanel()
        parser.AddParsedSubObject(panel)
        Dim closingLiteral As LiteralControl = __BuildControlLiteral23()
        parser.AddParsedSubObject(closingLiteral)
        ' The array has five slots: slot 0 holds the control, slot 1 stays Nothing, and slots 2 to
        ' 4 carry the values SetTraceData reads. Slot 4 is False for every container or input
        ' control in this file and True for every plain LiteralControl.
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 75787
        location(3) = 6559
        location(4) = False
        Me.SetTraceData(location)
        Return control
    End Function

    ''' <summary>
    ''' Text between pv9 and pv10. It uses the same text key as BuildPv10LeadingLiteral and
    ''' BuildPv10ClosingLiteral, yet each builder returns its own LiteralControl, because a control
    ''' can have only one parent and adding it a second time would move it.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildPv9TrailingLiteral() As LiteralControl
        Dim control As LiteralControl = New LiteralControl(Global.A.M.A(45723))
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 82346
        location(3) = 14
        location(4) = True
        Me.SetTraceData(location)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildPv10LeadingLiteral() As LiteralControl
        Dim control As LiteralControl = New LiteralControl(Global.A.M.A(45723))
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 82381
        location(3) = 14
        location(4) = True
        Me.SetTraceData(location)
        Return control
    End Function

    ''' <summary>
    ''' Shares its text key with BuildCustomFieldsClosingLiteral, but still returns a separate
    ''' instance for the same single-parent reason.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildPv10OpeningLiteral() As LiteralControl
        Dim control As LiteralControl = New LiteralControl(Global.A.M.A(49282))
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 82441
        location(3) = 18
        location(4) = True
        Me.SetTraceData(location)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildCustomFieldsOpeningLiteral() As LiteralControl
        Dim control As LiteralControl = New LiteralControl(Global.A.M.A(49081))
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 82497
        location(3) = 22
        location(4) = True
        Me.SetTraceData(location)
        Return control
    End Function

    ''' <summary>
    ''' Creates the phCustom placeholder and stores it in the page field. Nothing is added to it
    ''' here, so anything it shows has to be added at runtime through that field. A PlaceHolder
    ''' renders no markup of its own, only its children.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControlPhCustom() As PlaceHolder
        Dim control As PlaceHolder = New PlaceHolder()
        phCustom = control
        control.ID = Global.A.M.A(96740)
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 82519
        location(3) = 64
        location(4) = False
        Me.SetTraceData(location)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildCustomFieldsClosingLiteral() As LiteralControl
        Dim control As LiteralControl = New LiteralControl(Global.A.M.A(49282))
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 82583
        location(3) = 18
        location(4) = True
        Me.SetTraceData(location)
        Return control
    End Function

    ''' <summary>
    ''' Builds the CustomFields HTML element, whose tag name comes from the string lookup, and nests
    ''' the opening literal, phCustom and the closing literal inside it in that order. Because
    ''' phCustom is built here, calling this again would replace both the CustomFields and phCustom
    ''' fields with new instances.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControlCustomFields() As HtmlGenericControl
        Dim control As HtmlGenericControl = New HtmlGenericControl(Global.A.M.A(45769))
        CustomFields = control
        control.ID = Global.A.M.A(96757)
        Dim openingLiteral As LiteralControl = BuildCustomFieldsOpeningLiteral()
        Dim parser As IParserAccessor = control
        parser.AddParsedSubObject(openingLiteral)
        Dim placeHolder As PlaceHolder = BuildControlPhCustom()
        parser.AddParsedSubObject(placeHolder)
        Dim closingLiteral As LiteralControl = BuildCustomFieldsClosingLiteral()
        parser.AddParsedSubObject(closingLiteral)
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 82459
        location(3) = 148
        location(4) = False
        Me.SetTraceData(location)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildPv10ClosingLiteral() As LiteralControl
        Dim control As LiteralControl = New LiteralControl(Global.A.M.A(45723))
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 82607
        location(3) = 14
        location(4) = True
        Me.SetTraceData(location)
        Return control
    End Function

    ''' <summary>
    ''' Creates page view pv10 around the CustomFields element. As a result phCustom lives inside
    ''' pv10, and if pv10 is not visible, nothing inside it renders either.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControlPv10() As Global.Telerik.Web.UI.RadPageView
        Dim control As Global.Telerik.Web.UI.RadPageView = New Global.Telerik.Web.UI.RadPageView()
        pv10 = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(90521)
        Dim openingLiteral As LiteralControl = BuildPv10OpeningLiteral()
        Dim parser As IParserAccessor = control
        parser.AddParsedSubObject(openingLiteral)
        Dim customFieldsControl As HtmlGenericControl = BuildControlCustomFields()
        parser.AddParsedSubObject(customFieldsControl)
        Dim closingLiteral As LiteralControl = BuildPv10ClosingLiteral()
        parser.AddParsedSubObject(closingLiteral)
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 82395
        location(3) = 248
        location(4) = False
        Me.SetTraceData(location)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildMultiPageClosingLiteral() As LiteralControl
        Dim control As LiteralControl = New LiteralControl(Global.A.M.A(37583))
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 82643
        location(3) = 10
        location(4) = True
        Me.SetTraceData(location)
        Return control
    End Function

    ''' <summary>
    ''' Builds RadMultiPage1 with ten page views, from __BuildControlpv1, BuildPageViewSchedule,
    ''' BuildPageViewTasks, BuildPv4, MakeSvcBank, BuildPv6, BuildPv7, BuildPv8, BuildControlPv9 and
    ''' BuildControlPv10, with literal text between them. Every child is added through
    ''' AddParsedSubObject in markup order, so the order of these page view calls is the order of
    ''' the page views.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControlRadMultiPage1() As Global.Telerik.Web.UI.RadMultiPage
        Dim control As Global.Telerik.Web.UI.RadMultiPage = New Global.Telerik.Web.UI.RadMultiPage()
        RadMultiPage1 = control
        ' Points the multi-page at this page as its template control, because it is created inside
        ' the content template rather than directly under the page.
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(90555)
        ' Index 0 selects the first page view added below, the one from __BuildControlpv1. Moving
        ' another page view ahead of it changes which one is shown at first.
        control.SelectedIndex = 0
        ' A value of 100.0 with UnitType.Percentage renders as a width of 100%.
        control.Width = New Unit(100.0R, UnitType.Percentage)
        Dim literal1 As LiteralControl = BuildUnitLiteral1()
        Dim parser As IParserAccessor = control
        parser.AddParsedSubObject(literal1)
        Dim literal2 As LiteralControl = BuildUnitLiteral2()
        parser.AddParsedSubObject(literal2)
        Dim pageView1 As Global.Telerik.Web.UI.RadPageView = __BuildControlpv1()
        parser.AddParsedSubObject(pageView1)
        Dim literal3 As LiteralControl = __BuildControltagBlockquote()
        parser.AddParsedSubObject(literal3)
        Dim literal4 As LiteralControl = __BuildControltagBlockquote0()
        parser.AddParsedSubObject(literal4)
        Dim pageView2 As Global.Telerik.Web.UI.RadPageView = BuildPageViewSchedule()
        parser.AddParsedSubObject(pageView2)
        Dim literal5 As LiteralControl = BuildMultiPageLiteral1()
        parser.AddParsedSubObject(literal5)
        Dim pageView3 As Global.Telerik.Web.UI.RadPageView = BuildPageViewTasks()
        parser.AddParsedSubObject(pageView3)
        Dim literal6 As LiteralControl = BuildMultiPageLiteral2()
        parser.AddParsedSubObject(literal6)
        Dim literal7 As LiteralControl = Me.BuildMultiPageLiteral3()
        parser.AddParsedSubObject(literal7)
        Dim pageView4 As Global.Telerik.Web.UI.RadPageView = BuildPv4()
        parser.AddParsedSubObject(pageView4)
        Dim literal8 As LiteralControl = BuildPageViewsLiteral1()
        parser.AddParsedSubObject(literal8)
        Dim pageView5 As Global.Telerik.Web.UI.RadPageView = MakeSvcBank()
        parser.AddParsedSubObject(pageView5)
        Dim literal9 As LiteralControl = BuildTrailingLiteral1()
        parser.AddParsedSubObject(literal9)
        Dim pageView6 As Global.Telerik.Web.UI.RadPageView = BuildPv6()
        parser.AddParsedSubObject(pageView6)
        Dim literal10 As LiteralControl = BuildPv6TrailingLiteral()
        parser.AddParsedSubObject(literal10)
        Dim pageView7 As Global.Telerik.Web.UI.RadPageView = BuildPv7()
        parser.AddParsedSubObject(pageView7)
        Dim literal11 As LiteralControl = BuildPv7TrailingLiteral()
        parser.AddParsedSubObject(literal11)
        Dim pageView8 As Global.Telerik.Web.UI.RadPageView = BuildPv8()
        parser.AddParsedSubObject(pageView8)
        Dim literal12 As LiteralControl = __BuildControlLiteral1()
        parser.AddParsedSubObject(literal12)
        Dim literal13 As LiteralControl = __BuildControlLiteral2()
        parser.AddParsedSubObject(literal13)
        Dim pageView9 As Global.Telerik.Web.UI.RadPageView = BuildControlPv9()
        parser.AddParsedSubObject(pageView9)
        Dim literal14 As LiteralControl = BuildPv9TrailingLiteral()
        parser.AddParsedSubObject(literal14)
        Dim literal15 As LiteralControl = BuildPv10LeadingLiteral()
        parser.AddParsedSubObject(literal15)
        Dim pageView10 As Global.Telerik.Web.UI.RadPageView = BuildControlPv10()
        parser.AddParsedSubObject(pageView10)
        Dim literal16 As LiteralControl = BuildMultiPageClosingLiteral()
        parser.AddParsedSubObject(literal16)
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 25909
        location(3) = 56767
        location(4) = False
        Me.SetTraceData(location)
        Return control
    End Function

    ''' <summary>
    ''' Literal placed before the rt1 time view. Like the calendar literal and the closing literal,
    ''' it sets TemplateControl to the page, while the literals inside the page views in this file
    ''' do not.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTimeViewLeadingLiteral() As LiteralControl
        Dim control As LiteralControl = New LiteralControl(Global.A.M.A(96782))
        control.TemplateControl = Me
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 82676
        location(3) = 57
        location(4) = True
        Me.SetTraceData(location)
        Return control
    End Function

    ''' <summary>
    ''' Creates the rt1 time view as a direct child of the content template, outside the multi-page,
    ''' and stores it in the page field. Here it receives only its skin and ID, with no children.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControlRt1() As Global.Telerik.Web.UI.RadTimeView
        Dim control As Global.Telerik.Web.UI.RadTimeView = New Global.Telerik.Web.UI.RadTimeView()
        rt1 = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(85930)
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 82733
        location(3) = 47
        location(4) = False
        Me.SetTraceData(location)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildCalendarLeadingLiteral() As LiteralControl
        Dim control As LiteralControl = New LiteralControl(Global.A.M.A(23893))
        control.TemplateControl = Me
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 82780
        location(3) = 6
        location(4) = True
        Me.SetTraceData(location)
        Return control
    End Function

    ''' <summary>
    ''' Creates calendar rc1 right after rt1, also as a direct child of the content template. Like
    ''' rt1, it gets only its skin, its ID and TemplateControl here.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildControlRc1() As Global.Telerik.Web.UI.RadCalendar
        Dim control As Global.Telerik.Web.UI.RadCalendar = New Global.Telerik.Web.UI.RadCalendar()
        rc1 = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(85923)
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 82786
        location(3) = 47
        location(4) = False
        Me.SetTraceData(location)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildContentClosingLiteral() As LiteralControl
        Dim control As LiteralControl = New LiteralControl(Global.A.M.A(96897))
        control.TemplateControl = Me
        Dim location As Object() = New Object(4) {}
        location(0) = control
        location(2) = 82833
        location(3) = 14
        location(4) = True
        Me.SetTraceData(location)
        Return control
    End Function

    ''' <summary>
    ''' Body of the template registered by BuildControlTree. The framework calls it with the content
    ''' container when the master page instantiates the template, not during FrameworkInitialize. It
    ''' adds the header labels and fields, the pnlService, pnlQuote and PnlPM panels, the items
    ''' grid, the tab strip, the multi-page, and finally rt1 and rc1. Because the builders it calls
    ''' are what assign the page fields, fields such as RadMultiPage1, rt1 and rc1 stay Nothing
    ''' until this template has run.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildContentTemplate(ByVal container As Control)
        Dim literal1 As LiteralControl = Me.BuildLiteral1()
        ' The container is accessed through IParserAccessor, so children are added the same way
        ' the parser adds them from markup, and call order becomes render order.
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(literal1)
        Dim loadingPanel As Global.Telerik.Web.UI.RadAjaxLoadingPanel = BuildAjload()
        parser.AddParsedSubObject(loadingPanel)
        Dim literal2 As LiteralControl = BuildLiteral3()
        parser.AddParsedSubObject(literal2)
        Dim ajaxManager As Global.Telerik.Web.UI.RadAjaxManager = BuildRadAjaxManager1()
        parser.AddParsedSubObject(ajaxManager)
        Dim literal3 As LiteralControl = BuildLiteral4()
        parser.AddParsedSubObject(literal3)
        Dim label1 As Label = BuildLabel6()
        parser.AddParsedSubObject(label1)
        Dim literal4 As LiteralControl = BuildLiteral5()
        parser.AddParsedSubObject(literal4)
        Dim textBox1 As TextBox = BuildEdClient()
        parser.AddParsedSubObject(textBox1)
        Dim literal5 As LiteralControl = BuildLiteral6()
        parser.AddParsedSubObject(literal5)
        Dim label2 As Label = BuildLblSummary()
        parser.AddParsedSubObject(label2)
        Dim literal6 As LiteralControl = BuildLiteral7()
        parser.AddParsedSubObject(literal6)
        Dim textBox2 As TextBox = BuildEdSummary()
        parser.AddParsedSubObject(textBox2)
        Dim literal7 As LiteralControl = BuildLiteral8()
        parser.AddParsedSubObject(literal7)
        Dim linkButton1 As LinkButton = BuildBtnProjectID()
        parser.AddParsedSubObject(linkButton1)
        Dim literal8 As LiteralControl = BuildLiteral9()
        parser.AddParsedSubObject(literal8)
        Dim comboBox1 As Global.Telerik.Web.UI.RadComboBox = BuildCbProjectID()
        parser.AddParsedSubObject(comboBox1)
        Dim literal9 As LiteralControl = BuildLiteral10()
        parser.AddParsedSubObject(literal9)
        Dim hyperLink1 As HyperLink = BuildBtnWorkorderCategoryID()
        parser.AddParsedSubObject(hyperLink1)
        Dim literal10 As LiteralControl = __BuildControllblWorkorderNumber()
        parser.AddParsedSubObject(literal10)
        Dim comboBox2 As Global.Telerik.Web.UI.RadComboBox = __BuildControlcbWorkorderCategoryID()
        parser.AddParsedSubObject(comboBox2)
        Dim literal11 As LiteralControl = __BuildControl__control2()
        parser.AddParsedSubObject(literal11)
        Dim label3 As Label = __BuildControllblCustomerContactName()
        parser.AddParsedSubObject(label3)
        Dim textBox3 As TextBox = __BuildControledCustomerContactName()
        parser.AddParsedSubObject(textBox3)
        Dim literal12 As LiteralControl = __BuildControl__control3()
        parser.AddParsedSubObject(literal12)
        Dim label4 As Label = __BuildControllblCustomerReferenceNumber()
        parser.AddParsedSubObject(label4)
        Dim textBox4 As TextBox = __BuildControledCustomerReferenceNumber()
        parser.AddParsedSubObject(textBox4)
        Dim literal13 As LiteralControl = __BuildControl__control4()
        parser.AddParsedSubObject(literal13)
        Dim label5 As Label = __BuildControllblInternalReferenceNumber()
        parser.AddParsedSubObject(label5)
        Dim textBox5 As TextBox = __BuildControledInternalReferenceNumber()
        parser.AddParsedSubObject(textBox5)
        Dim literal14 As LiteralControl = __BuildControl__control5()
        parser.AddParsedSubObject(literal14)
        Dim checkBox1 As CheckBox = __BuildControlckOnsite()
        parser.AddParsedSubObject(checkBox1)
        Dim literal15 As LiteralControl = __BuildControl__control6()
        parser.AddParsedSubObject(literal15)
        Dim literal16 As LiteralControl = __BuildControl__control7()
        parser.AddParsedSubObject(literal16)
        Dim panel1 As Panel = __BuildControlpnlService()
        parser.AddParsedSubObject(panel1)
        Dim literal17 As LiteralControl = __BuildControl__control20()
        parser.AddParsedSubObject(literal17)
        Dim literal18 As LiteralControl = __BuildControl__control21()
        parser.AddParsedSubObject(literal18)
        Dim panel2 As Panel = BuildControlpnlQuote()
        parser.AddParsedSubObject(panel2)
        Dim literal19 As LiteralControl = BuildLiteral14034()
        parser.AddParsedSubObject(literal19)
        Dim literal20 As LiteralControl = BuildLiteral14078()
        parser.AddParsedSubObject(literal20)
        Dim panel3 As Panel = BuildControlPnlPM()
        parser.AddParsedSubObject(panel3)
        Dim literal21 As LiteralControl = BuildPageLiteral1()
        parser.AddParsedSubObject(literal21)
        Dim literal22 As LiteralControl = BuildPageLiteral2()
        parser.AddParsedSubObject(literal22)
        Dim grid1 As Global.Telerik.Web.UI.RadGrid = BuildGridWorkorderItems()
        parser.AddParsedSubObject(grid1)
        Dim literal23 As LiteralControl = BuildTabsLiteral1()
        parser.AddParsedSubObject(literal23)
        Dim literal24 As LiteralControl = BuildTabsLiteral2()
        parser.AddParsedSubObject(literal24)
        Dim tabStrip1 As Global.Telerik.Web.UI.RadTabStrip = BuildRadTabStrip1()
        parser.AddParsedSubObject(tabStrip1)
        Dim literal25 As LiteralControl = BuildTabsLiteral3()
        parser.AddParsedSubObject(literal25)
        ' The multi-page is added right after the tab strip and its trailing literal, and its page
        ' views come from BuildControlRadMultiPage1 above.
        Dim multiPage As Global.Telerik.Web.UI.RadMultiPage = BuildControlRadMultiPage1()
        parser.AddParsedSubObject(multiPage)
        Dim literal26 As LiteralControl = BuildTimeViewLeadingLiteral()
        parser.AddParsedSubObject(literal26)
        Dim timeView As Global.Telerik.Web.UI.RadTimeView = BuildControlRt1()
        parser.AddParsedSubObject(timeView)
        Dim literal27 As LiteralControl = BuildCalendarLeadingLiteral()
        parser.AddParsedSubObject(literal27)
        Dim calendar As Global.Telerik.Web.UI.RadCalendar = BuildControlRc1()
        parser.AddParsedSubObject(calendar)
        Dim literal28 As LiteralControl = BuildContentClosingLiteral()
        parser.AddParsedSubObject(literal28)
    End Sub

    ''' <summary>
    ''' Sets the page-level options and then registers the content template. MasterPageFile has to
    ''' be assigned this early because ASP.NET rejects changes after PreInit, and
    ''' FrameworkInitialize runs before PreInit.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildControlTree(ByVal page As workorderedit_aspx)
        page.MasterPageFile = Global.A.M.A(52694)
        ' With event validation off, postback and callback values are not checked against the
        ' values registered during rendering, so a control can post back a value the server never
        ' rendered.
        page.EnableEventValidation = False
        ' Runs before any content control exists, so any culture it sets is already in effect when
        ' the template builds those controls.
        InitializeCulture()
        ' This only registers the template under the looked-up key. BuildContentTemplate runs
        ' later, when the master page asks for this content.
        AddContentTemplate(Global.A.M.A(51967), New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildContentTemplate)))
        Dim parser As IParserAccessor = page
        ' A single literal added directly to the page, outside the content template.
        parser.AddParsedSubObject(New LiteralControl(Global.A.M.A(2401)))
    End Sub

    ''' <summary>
    ''' Runs the base initialization first, then builds the tree on this same page instance, then
    ''' passes the shared fm value to AddWrappedFileDependencies.
    ''' </summary>
    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.BuildControlTree(Me)
        AddWrappedFileDependencies(fm)
    End Sub

    ''' <summary>
    ''' Returns the same fixed value for every instance of this page type.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 1062993133
    End Function

    ''' <summary>
    ''' Hands the request straight to the base page's processing, which is what lets this class
    ''' stand as its own IHttpHandler.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
