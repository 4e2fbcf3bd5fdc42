' Builds the control tree for a page that inherits MemoToChooser: a head with a title, then a form
' holding a script manager, a form decorator, two save image buttons, a five-column grid and a
' label. The constructor fills shared fields once per process, and FrameworkInitialize later reads
' them while it runs BuildTree. Each builder creates one control, assigns it to the matching
' inherited field, and hands it to SetTraceData. Parents then add the children in a fixed order,
' and that order is the order in which the markup renders.
Option Explicit On
Option Strict On

Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
''' <summary>
''' Request handler for the page; every request runs ProcessRequest, which drives
''' FrameworkInitialize and so the whole BuildTree chain.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class memotochooser_aspx
    Inherits MemoToChooser
    Implements System.Web.IHttpHandler

    ''' <summary>
    ''' Guards the one-time setup in the constructor, so the string resource is read and the
    ''' dependencies are wrapped only by the first instance.
    ''' </summary>
    Private Shared initialized As Boolean
    ''' <summary>
    ''' Filled once by ReadStringResource in the constructor and handed to SetStringResourcePointer
    ''' on every FrameworkInitialize call, so all instances share this one object.
    ''' </summary>
    Private Shared stringResource As Object
    ''' <summary>
    ''' Wrapped form of the two paths gathered in the constructor; it is registered again on each
    ''' FrameworkInitialize.
    ''' </summary>
    Private Shared fileDependencies As Object

    ''' <summary>
    ''' Sets the app-relative path on each instance, but fills the shared fields only when
    ''' initialized is still False.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = Global.A.M.A(44305)
        If Not initialized Then
            stringResource = Me.ReadStringResource()
            Dim dependencies(1) As String
            dependencies(0) = Global.A.M.A(44305)
            dependencies(1) = Global.A.M.A(44346)
            ' The same key as the AppRelativeVirtualPath value above is passed as the first
            ' dependency, so the page's own path is one of the two files registered.
            fileDependencies = GetWrappedFileDependencies(dependencies)
            initialized = True
        End If
        ' ScriptTimeout is measured in seconds, so 30000000 comes to about 347 days, and this runs
        ' on every instance.
        Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Shared initializer, so it runs once before any instance is built; when the lookup fails the
    ''' field stays Nothing and SetTraceData does nothing.
    ''' </summary>
    Private Shared traceDataMethod As MethodInfo = GetTraceDataMethod(Global.A.M.A(25258))

    ''' <summary>
    ''' Each literal builder follows this shape: it makes a fixed-text LiteralControl and passes a
    ''' five-slot array to SetTraceData. Slot 1 stays Nothing, slots 2 and 3 hold constants that
    ''' differ per control, and slot 4 is True for every LiteralControl builder and False for every
    ''' other control.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLiteral1() As LiteralControl
        Dim literal As New LiteralControl(Global.A.M.A(23137))
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(2) = 257
        traceData(3) = 170
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Resolves a public method by name on a type looked up by name. GetType is called with
    ''' throwOnError False and case-sensitive matching, so a missing type gives Nothing and not an
    ''' exception.
    ''' </summary>
    Private Shared Function GetTraceDataMethod(ByVal methodName As String) As MethodInfo
        Dim traceType As Type = Type.GetType(Global.A.M.A(23479), False, False)
        If traceType IsNot Nothing Then
            Return traceType.GetMethod(methodName)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Invokes the resolved method with a Nothing target, so it must be Shared, and the array's
    ''' five elements become its arguments in order. When the method was not found, this call is a
    ''' no-op.
    ''' </summary>
    Private Sub SetTraceData(ByVal traceData As Object())
        If traceDataMethod IsNot Nothing Then
            traceDataMethod.Invoke(Nothing, traceData)
        End If
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildTitle() As HtmlTitle
        Dim title As New HtmlTitle()
        Dim traceData(4) As Object
        traceData(0) = title
        traceData(2) = 454
        traceData(3) = 15
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return title
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral2() As LiteralControl
        Dim literal As New LiteralControl(Global.A.M.A(42905))
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(2) = 469
        traceData(3) = 586
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Builds the head and adds the title before literal2, so the title renders first inside it.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHead() As HtmlHead
        Dim head As New HtmlHead(Global.A.M.A(23855))
        Dim title As HtmlTitle = BuildTitle()
        Dim parser As IParserAccessor = head
        parser.AddParsedSubObject(title)
        Dim literal As LiteralControl = BuildLiteral2()
        parser.AddParsedSubObject(literal)
        Dim traceData(4) As Object
        traceData(0) = head
        traceData(2) = 427
        traceData(3) = 635
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return head
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral3() As LiteralControl
        Dim literal As New LiteralControl(Global.A.M.A(23864))
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(2) = 1062
        traceData(3) = 14
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral4() As LiteralControl
        Dim literal As New LiteralControl(Global.A.M.A(23893))
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(2) = 1108
        traceData(3) = 6
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Assigns the inherited rsm field before setting the ID, so code in the base class sees this
    ''' same instance.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildRsm() As Telerik.Web.UI.RadScriptManager
        Dim manager As New Telerik.Web.UI.RadScriptManager()
        rsm = manager
        manager.ID = Global.A.M.A(23906)
        Dim traceData(4) As Object
        traceData(0) = manager
        traceData(2) = 1114
        traceData(3) = 83
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return manager
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral5() As LiteralControl
        Dim literal As New LiteralControl(Global.A.M.A(23893))
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(2) = 1197
        traceData(3) = 6
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Like the other non-literal controls, the decorator gets ApplyStyleSheetSkin(Me) before its
    ''' ID is set.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildRfd() As Telerik.Web.UI.RadFormDecorator
        Dim decorator As New Telerik.Web.UI.RadFormDecorator()
        rfd = decorator
        decorator.ApplyStyleSheetSkin(Me)
        decorator.ID = Global.A.M.A(23913)
        Dim traceData(4) As Object
        traceData(0) = decorator
        traceData(2) = 1203
        traceData(3) = 52
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return decorator
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral6() As LiteralControl
        Dim literal As New LiteralControl(Global.A.M.A(23920))
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(2) = 1255
        traceData(3) = 21
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' The top save button; BuildBtnSave makes the bottom one with a different ID but the same
    ''' ImageUrl key and the same btnSave_Click handler, so both trigger one action.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildBtnSave1() As ImageButton
        Dim button As New ImageButton()
        btnSave1 = button
        button.ApplyStyleSheetSkin(Me)
        button.ID = Global.A.M.A(44079)
        button.ImageUrl = Global.A.M.A(24989)
        AddHandler button.Click, AddressOf btnSave_Click
        Dim traceData(4) As Object
        traceData(0) = button
        traceData(2) = 1276
        traceData(3) = 103
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return button
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral7() As LiteralControl
        Dim literal As New LiteralControl(Global.A.M.A(37583))
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(2) = 1379
        traceData(3) = 10
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildTemplateLiteral1() As LiteralControl
        Dim literal As New LiteralControl(Global.A.M.A(44096))
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(2) = 1666
        traceData(3) = 30
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' The row checkbox. TemplateControl = Me ties it to this page, and its DataBinding handler
    ''' sets Checked from the row's data item.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildCheckBox() As CheckBox
        Dim check As New CheckBox()
        check.TemplateControl = Me
        check.ApplyStyleSheetSkin(Me)
        check.ID = Global.A.M.A(41354)
        AddHandler check.DataBinding, AddressOf __DataBinding__control16
        Dim traceData(4) As Object
        traceData(0) = check
        traceData(2) = 1696
        traceData(3) = 112
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return check
    End Function

    ''' <summary>
    ''' Runs for each grid row as it data-binds. BindingContainer is the row's GridItem, so Eval
    ''' reads the field named by the same key that BuildCheckColumn uses as DataField and
    ''' UniqueName.
    ''' </summary>
    Public Sub __DataBinding__control16(ByVal sender As Object, ByVal e As EventArgs)
        Dim check As CheckBox = CType(sender, CheckBox)
        Dim item As Telerik.Web.UI.GridItem = CType(check.BindingContainer, Telerik.Web.UI.GridItem)
        ' DirectCast needs a boxed Boolean, so a DBNull or any non-Boolean value in that field
        ' throws InvalidCastException during binding.
        check.Checked = DirectCast(DataBinder.Eval(item.DataItem, Global.A.M.A(41398)), Boolean)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildTemplateLiteral2() As LiteralControl
        Dim literal As New LiteralControl(Global.A.M.A(44157))
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(2) = 1808
        traceData(3) = 26
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Runs once per row each time the grid instantiates the template, adding a fresh literal,
    ''' checkbox and closing literal to that row's container. The GridItem acts as naming container,
    ''' so the repeated checkbox ID stays unique per row.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildCheckTemplate(ByVal container As Control)
        Dim literal As LiteralControl = BuildTemplateLiteral1()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(literal)
        Dim check As CheckBox = BuildCheckBox()
        parser.AddParsedSubObject(check)
        Dim closingLiteral As LiteralControl = BuildTemplateLiteral2()
        parser.AddParsedSubObject(closingLiteral)
    End Sub

    ''' <summary>
    ''' The first of the five columns; the template builds the row checkbox.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildCheckColumn() As Telerik.Web.UI.GridTemplateColumn
        Dim column As New Telerik.Web.UI.GridTemplateColumn()
        ' Nothing is passed as the extract-values delegate, so the template binds only one way: it
        ' sets Checked but does not collect the value back into the row.
        column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildCheckTemplate), Nothing)
        column.DataField = Global.A.M.A(41398)
        column.UniqueName = Global.A.M.A(41398)
        Return column
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildColumn1() As Telerik.Web.UI.GridBoundColumn
        Dim column As New Telerik.Web.UI.GridBoundColumn()
        column.ReadOnly = True
        column.UniqueName = Global.A.M.A(41180)
        column.HeaderText = Global.A.M.A(41180)
        column.DataField = Global.A.M.A(41180)
        Return column
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildColumn2() As Telerik.Web.UI.GridBoundColumn
        Dim column As New Telerik.Web.UI.GridBoundColumn()
        column.ReadOnly = True
        column.UniqueName = Global.A.M.A(41212)
        column.HeaderText = Global.A.M.A(41212)
        column.DataField = Global.A.M.A(41212)
        Return column
    End Function

    ''' <summary>
    ''' Read-only checkbox column; its HeaderText uses a different key from its DataField and
    ''' UniqueName, unlike the bound columns.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildCheckBoxColumn() As Telerik.Web.UI.GridCheckBoxColumn
        Dim column As New Telerik.Web.UI.GridCheckBoxColumn()
        column.ReadOnly = True
        column.DataField = Global.A.M.A(41278)
        column.UniqueName = Global.A.M.A(41278)
        column.HeaderText = Global.A.M.A(44210)
        Return column
    End Function

    ''' <summary>
    ''' Not marked ReadOnly, unlike columns 2 to 4; Display = False keeps the column in the grid but
    ''' hides it when rendered.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHiddenColumn() As Telerik.Web.UI.GridBoundColumn
        Dim column As New Telerik.Web.UI.GridBoundColumn()
        column.UniqueName = Global.A.M.A(41375)
        column.Display = False
        column.HeaderText = Global.A.M.A(41375)
        column.DataField = Global.A.M.A(41375)
        Return column
    End Function

    ''' <summary>
    ''' Columns appear in the order they are added: template checkbox, two read-only bound columns,
    ''' read-only checkbox column, hidden column.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildColumns(ByVal columns As Telerik.Web.UI.GridColumnCollection)
        Dim checkColumn As Telerik.Web.UI.GridTemplateColumn = BuildCheckColumn()
        columns.Add(checkColumn)
        Dim column1 As Telerik.Web.UI.GridBoundColumn = BuildColumn1()
        columns.Add(column1)
        Dim column2 As Telerik.Web.UI.GridBoundColumn = BuildColumn2()
        columns.Add(column2)
        Dim checkBoxColumn As Telerik.Web.UI.GridCheckBoxColumn = BuildCheckBoxColumn()
        columns.Add(checkBoxColumn)
        Dim hiddenColumn As Telerik.Web.UI.GridBoundColumn = BuildHiddenColumn()
        columns.Add(hiddenColumn)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildMasterTableView(ByVal tableView As Telerik.Web.UI.GridTableView)
        Me.BuildColumns(tableView.Columns)
    End Sub

    ''' <summary>
    ''' Sizes the grid to 90 percent of its container.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildRadGrid1() As Telerik.Web.UI.RadGrid
        Dim grid As New Telerik.Web.UI.RadGrid()
        RadGrid1 = grid
        grid.ApplyStyleSheetSkin(Me)
        grid.ID = Global.A.M.A(44217)
        grid.Width = New Unit(90.0R, UnitType.Percentage)
        ' With auto-generation off, only the five columns added by BuildMasterTableView appear,
        ' whatever fields the data source carries.
        grid.AutoGenerateColumns = False
        Me.BuildMasterTableView(grid.MasterTableView)
        Dim traceData(4) As Object
        traceData(0) = grid
        traceData(2) = 1389
        traceData(3) = 1254
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return grid
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral8() As LiteralControl
        Dim literal As New LiteralControl(Global.A.M.A(37583))
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(2) = 2643
        traceData(3) = 10
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildBtnSave() As ImageButton
        Dim button As New ImageButton()
        btnSave = button
        button.ApplyStyleSheetSkin(Me)
        button.ID = Global.A.M.A(44234)
        button.ImageUrl = Global.A.M.A(24989)
        AddHandler button.Click, AddressOf btnSave_Click
        Dim traceData(4) As Object
        traceData(0) = button
        traceData(2) = 2653
        traceData(3) = 102
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return button
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral9() As LiteralControl
        Dim literal As New LiteralControl(Global.A.M.A(44249))
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(2) = 2755
        traceData(3) = 18
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' The label is added last among the form's controls, after the bottom save button, so its text
    ''' renders near the end of the form.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLblScript() As Label
        Dim label As New Label()
        lblScript = label
        label.ApplyStyleSheetSkin(Me)
        label.ID = Global.A.M.A(44286)
        Dim traceData(4) As Object
        traceData(0) = label
        traceData(2) = 2773
        traceData(3) = 43
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return label
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral10() As LiteralControl
        Dim literal As New LiteralControl(Global.A.M.A(23893))
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(2) = 2816
        traceData(3) = 6
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Adds the children in this order: literal, script manager, literal, decorator, literal, top
    ''' save button, literal, grid, literal, bottom save button, literal, label, literal. The script
    ''' manager comes before any other control in the form.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildForm1() As HtmlForm
        Dim form As New HtmlForm()
        form1 = form
        form.ID = Global.A.M.A(25102)
        Dim literal4 As LiteralControl = BuildLiteral4()
        Dim parser As IParserAccessor = form
        parser.AddParsedSubObject(literal4)
        Dim scriptManager As Telerik.Web.UI.RadScriptManager = BuildRsm()
        parser.AddParsedSubObject(scriptManager)
        Dim literal5 As LiteralControl = BuildLiteral5()
        parser.AddParsedSubObject(literal5)
        Dim decorator As Telerik.Web.UI.RadFormDecorator = BuildRfd()
        parser.AddParsedSubObject(decorator)
        Dim literal6 As LiteralControl = BuildLiteral6()
        parser.AddParsedSubObject(literal6)
        Dim topSaveButton As ImageButton = BuildBtnSave1()
        parser.AddParsedSubObject(topSaveButton)
        Dim literal7 As LiteralControl = BuildLiteral7()
        parser.AddParsedSubObject(literal7)
        Dim grid As Telerik.Web.UI.RadGrid = BuildRadGrid1()
        parser.AddParsedSubObject(grid)
        Dim literal8 As LiteralControl = BuildLiteral8()
        parser.AddParsedSubObject(literal8)
        Dim bottomSaveButton As ImageButton = BuildBtnSave()
        parser.AddParsedSubObject(bottomSaveButton)
        Dim literal9 As LiteralControl = BuildLiteral9()
        parser.AddParsedSubObject(literal9)
        Dim scriptLabel As Label = BuildLblScript()
        parser.AddParsedSubObject(scriptLabel)
        Dim literal10 As LiteralControl = BuildLiteral10()
        parser.AddParsedSubObject(literal10)
        Dim traceData(4) As Object
        traceData(0) = form
        traceData(2) = 1076
        traceData(3) = 1753
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return form
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral11() As LiteralControl
        Dim literal As New LiteralControl(Global.A.M.A(25113))
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(2) = 2829
        traceData(3) = 20
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return literal
    End Function

    ''' <summary>
    ''' Builds the page root: literal1, head, literal3, form, literal11, added in that order.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildTree(ByVal page As memotochooser_aspx)
        ' Turns off event validation for postbacks from this page's controls.
        page.EnableEventValidation = False
        ' Called before any control is built, so the culture is set before the literals and
        ' controls are created.
        InitializeCulture()
        Dim literal1 As LiteralControl = Me.BuildLiteral1()
        Dim parser As IParserAccessor = page
        parser.AddParsedSubObject(literal1)
        Dim head As HtmlHead = BuildHead()
        parser.AddParsedSubObject(head)
        Dim literal3 As LiteralControl = BuildLiteral3()
        parser.AddParsedSubObject(literal3)
        Dim form As HtmlForm = BuildForm1()
        parser.AddParsedSubObject(form)
        Dim literal11 As LiteralControl = BuildLiteral11()
        parser.AddParsedSubObject(literal11)
    End Sub

    ''' <summary>
    ''' MyBase runs first, then the string-resource pointer is set before BuildTree creates the
    ''' controls, and the file dependencies are added once the tree exists.
    ''' </summary>
    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(stringResource, 0)
        Me.BuildTree(Me)
        AddWrappedFileDependencies(fileDependencies)
    End Sub

    ''' <summary>
    ''' Returns a fixed value, so the hash is the same on every call and for every instance.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1031396951
    End Function

    ''' <summary>
    ''' Delegates straight to the base Page pipeline; this override exists to satisfy the
    ''' IHttpHandler declaration on the class.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
