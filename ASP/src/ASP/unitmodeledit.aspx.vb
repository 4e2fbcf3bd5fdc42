' Builds the control tree of the unit model edit page on top of the logic it inherits from
' UnitModelEdit, and plugs that tree into a master page. The constructor records the page path
' and, once per application domain, a shared list of file dependencies. FrameworkInitialize then
' runs BuildControlTree, which sets the master page and registers BuildContentTemplate as a
' deferred content template. When that template is instantiated, it calls the container builders
' (divError, divC1, divC2, CustomFields), and each of these calls its leaf builders in render
' order. Every builder stores its control in the matching page member and reports it through
' SetTraceData, which does nothing unless an optional helper type could be loaded.
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
''' <summary>
''' The inherited base class supplies the page behaviour. This class only adds control construction,
''' storing each named control in a member such as edName or cbVendor so that page code can reach
''' it.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class unitmodeledit_aspx
    Inherits UnitModelEdit
    Implements System.Web.IHttpHandler

    ''' <summary>
    ''' Shared across all instances, so only the first page instance in the application domain
    ''' builds the dependency list. Every later constructor skips that block.
    ''' </summary>
    Private Shared _initialized As Boolean
    ''' <summary>
    ''' Holds the wrapped dependency list built in the constructor and consumed by
    ''' AddWrappedFileDependencies in FrameworkInitialize. The constructor always runs before
    ''' FrameworkInitialize and sets this on first use, so the value is in place by the time it is
    ''' read.
    ''' </summary>
    Private Shared _fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        ' Set on every instance, not only the first. The same key is reused as the first
        ' dependency below, so the page's own path is one of the files it depends on.
        Me.AppRelativeVirtualPath = Global.A.M.A(129638)
        If Not _initialized Then
            ' Four entries at indices 0 to 3. The second uses the same key that BuildControlTree
            ' assigns to MasterPageFile, so the master page is among the tracked files.
            Dim dependencies(3) As String
            dependencies(0) = Global.A.M.A(129638)
            dependencies(1) = Global.A.M.A(52694)
            dependencies(2) = Global.A.M.A(96967)
            dependencies(3) = Global.A.M.A(129679)
            ' Conversion happens once. The flag is set only after the wrapped list is stored, so
            ' an exception here leaves _initialized False and the next instance tries again.
            _fileDependencies = GetWrappedFileDependencies(dependencies)
            _initialized = True
        End If
        ' ScriptTimeout is measured in seconds. For example, 30,000,000 s divided by 86,400 s per
        ' day is about 347 days, so in practice this limit never stops a request.
        Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Resolved once when the class is first used. It stays Nothing when the helper type or method
    ''' cannot be found, and every SetTraceData call then returns without doing anything.
    ''' </summary>
    Private Shared _setTraceDataMethod As MethodInfo = LoadPageInspectorHelper(Global.A.M.A(25258))

    <DebuggerNonUserCode()>
    Private Function BuildLiteral1() As LiteralControl
        ' Leading text of the content template. Every literal builder here fills slots 0, 2, 3 and
        ' 4 of a five-element array, leaves slot 1 as Nothing, and sets slot 4 to True. Every
        ' builder of a server control sets slot 4 to False instead.
        Dim control As New LiteralControl(Global.A.M.A(23893))
        control.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 440
        traceData(3) = 6
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    Private Shared Function LoadPageInspectorHelper(ByVal helperName As String) As MethodInfo
        ' Both flags are False. A missing type therefore returns Nothing instead of throwing, and
        ' the type name must match exactly, including case.
        Dim helperType As Type = Type.GetType(Global.A.M.A(23479), False, False)
        If helperType IsNot Nothing Then
            ' GetMethod searches public members by name only. If there is no such method, the
            ' result is Nothing and tracing stays switched off for the life of the application
            ' domain.
            Return helperType.GetMethod(helperName)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Passes one control's trace information to the resolved helper method.
    ''' </summary>
    Private Sub SetTraceData(ByVal parameters As Object())
        If _setTraceDataMethod IsNot Nothing Then
            ' The target is Nothing, so the helper is called as a Shared method. The array is
            ' expanded into its argument list, so the five elements must line up with the helper's
            ' parameters.
            _setTraceDataMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildLiteral2() As LiteralControl
        ' Uses the same text key as BuildLiteral27. Here it is the first child of divError, placed
        ' ahead of phErrors.
        Dim control As New LiteralControl(Global.A.M.A(37583))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 513
        traceData(3) = 10
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlphErrors() As PlaceHolder
        Dim control As New PlaceHolder()
        ' Stored in phErrors before it joins divError, so page code can add error output to it.
        ' Its view state is off, so anything placed in it is not carried across postbacks and must
        ' be added again on each request that shows errors.
        phErrors = control
        control.ID = Global.A.M.A(45752)
        control.EnableViewState = False
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 523
        traceData(3) = 88
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral3() As LiteralControl
        ' Same text key as BuildLiteral1, but unlike that builder it does not set TemplateControl.
        ' It is the last child of divError.
        Dim control As New LiteralControl(Global.A.M.A(23893))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 611
        traceData(3) = 6
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControldivError() As HtmlGenericControl
        ' The same tag key is used for divError, divC1, divC2 and CustomFields, so all four
        ' containers render as the same kind of element.
        Dim control As New HtmlGenericControl(Global.A.M.A(45769))
        divError = control
        control.TemplateControl = Me
        control.ID = Global.A.M.A(45776)
        ' IAttributeAccessor writes the attribute directly into the rendered tag. CustomFields
        ' sets the same attribute name key with a different value key.
        CType(control, IAttributeAccessor).SetAttribute(Global.A.M.A(45793), Global.A.M.A(45804))
        ' Hidden until page code sets Visible to True. While hidden, neither the container nor
        ' phErrors renders any HTML, although both still exist in the tree and can be filled.
        control.Visible = False
        Dim literal1 As LiteralControl = BuildLiteral2()
        Dim parser As IParserAccessor = control
        ' Children are appended as literal, placeholder, literal. This order is the order in which
        ' they render inside the tag.
        parser.AddParsedSubObject(literal1)
        Dim placeHolder1 As PlaceHolder = BuildControlphErrors()
        parser.AddParsedSubObject(placeHolder1)
        Dim literal2 As LiteralControl = BuildLiteral3()
        parser.AddParsedSubObject(literal2)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 446
        traceData(3) = 177
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral4() As LiteralControl
        ' Same text key as BuildLiteral1. It separates divError from divC1 in the content
        ' template.
        Dim control As New LiteralControl(Global.A.M.A(23893))
        control.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 623
        traceData(3) = 6
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral5() As LiteralControl
        ' Same text key as BuildLiteral15, which opens divC2. Both columns therefore start with
        ' the same markup.
        Dim control As New LiteralControl(Global.A.M.A(97467))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 660
        traceData(3) = 41
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlckActive() As CheckBox
        Dim control As New CheckBox()
        ckActive = control
        ' The stylesheet skin is applied before any explicit property is set, so the values
        ' assigned below override any the theme supplies.
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(97550)
        control.Text = Global.A.M.A(97567)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        ' With view state off, a Checked value assigned from code is not remembered across a
        ' postback. Page code has to assign it again on each request where it matters.
        control.EnableViewState = False
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 701
        traceData(3) = 129
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral6() As LiteralControl
        ' This text key separates fields throughout divC1 and divC2. It is shared by eleven
        ' literal builders.
        Dim control As New LiteralControl(Global.A.M.A(97612))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 830
        traceData(3) = 57
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlLabel2() As Label
        Dim control As New Label()
        Label2 = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(53274)
        control.EnableViewState = False
        ' The caption comes from a text key. Like the other labels here, the caption is fixed at
        ' build time, not bound to data.
        control.Text = Global.A.M.A(128721)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        ' Points at the same ID key that BuildControledName gives edName, so the label renders
        ' linked to the name box. ASP.NET throws at render time if no control with this ID can be
        ' found, so the two keys must change together.
        control.AssociatedControlID = Global.A.M.A(97776)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 887
        traceData(3) = 164
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControledName() As TextBox
        Dim control As New TextBox()
        edName = control
        control.ApplyStyleSheetSkin(Me)
        ' Must stay equal to Label2's AssociatedControlID.
        control.ID = Global.A.M.A(97776)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        ' Posted text is still loaded from the form on postback. Only text assigned from code is
        ' not preserved in view state.
        control.EnableViewState = False
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 1051
        traceData(3) = 112
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral7() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(97612))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 1163
        traceData(3) = 57
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlLabel4() As Label
        Dim control As New Label()
        Label4 = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(55492)
        control.EnableViewState = False
        control.Text = Global.A.M.A(128768)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        ' Matches the ID key of edModelNumber, linking this label to the model number box.
        control.AssociatedControlID = Global.A.M.A(128829)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 1220
        traceData(3) = 178
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControledModelNumber() As TextBox
        Dim control As New TextBox()
        edModelNumber = control
        control.ApplyStyleSheetSkin(Me)
        ' Must stay equal to Label4's AssociatedControlID.
        control.ID = Global.A.M.A(128829)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        control.EnableViewState = False
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 1398
        traceData(3) = 119
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral8() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(97612))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 1517
        traceData(3) = 57
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlbtnCategoryID() As LinkButton
        Dim control As New LinkButton()
        btnCategoryID = control
        control.ApplyStyleSheetSkin(Me)
        ' No Click or Command handler is attached in this builder. It sits directly before the
        ' category combo box in divC1.
        control.ID = Global.A.M.A(128856)
        control.EnableViewState = False
        control.Text = Global.A.M.A(128883)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 1574
        traceData(3) = 136
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlcbUnitModelCategoryID() As Telerik.Web.UI.RadComboBox
        Dim control As New Telerik.Web.UI.RadComboBox()
        cbUnitModelCategoryID = control
        DirectCast(control, Control).ApplyStyleSheetSkin(Me)
        DirectCast(control, Control).ID = Global.A.M.A(128928)
        DirectCast(control, Control).EnableViewState = False
        DirectCast(control, WebControl).Width = New Unit(100.0R, UnitType.Percentage)
        ' MarkFirstMatch highlights the first item whose text matches what the user types. Unlike
        ' cbVendor, no ItemsRequested handler or more-results box is set, so its items are not
        ' loaded on demand through this code.
        control.MarkFirstMatch = True
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 1710
        traceData(3) = 183
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral9() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(97612))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 1893
        traceData(3) = 57
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlbtnVendor() As LinkButton
        Dim control As New LinkButton()
        btnVendor = control
        control.ApplyStyleSheetSkin(Me)
        ' Placed directly before cbVendor, mirroring the way btnCategoryID precedes the category
        ' combo box. No handler is attached here either.
        control.ID = Global.A.M.A(128971)
        control.EnableViewState = False
        control.Text = Global.A.M.A(128990)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 1950
        traceData(3) = 121
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlcbVendor() As Telerik.Web.UI.RadComboBox
        Dim control As New Telerik.Web.UI.RadComboBox()
        cbVendor = control
        DirectCast(control, Control).ApplyStyleSheetSkin(Me)
        DirectCast(control, Control).ID = Global.A.M.A(129013)
        DirectCast(control, Control).EnableViewState = False
        DirectCast(control, WebControl).Width = New Unit(100.0R, UnitType.Percentage)
        ' Shows the box the client uses to ask for further items. Those requests reach the server
        ' through the ItemsRequested handler attached below.
        control.ShowMoreResultsBox = True
        control.MarkFirstMatch = True
        ' Attached before the control joins the tree, so the handler is already in place when the
        ' first on-demand request is raised.
        AddHandler control.ItemsRequested, AddressOf cbVendor_ItemsRequested
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 2071
        traceData(3) = 239
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral10() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(97612))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 2310
        traceData(3) = 57
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlLabel5() As Label
        Dim control As New Label()
        Label5 = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(55558)
        control.EnableViewState = False
        control.Text = Global.A.M.A(129030)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        ' Matches edUPC's ID key, so the label is linked to the UPC box.
        control.AssociatedControlID = Global.A.M.A(129075)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 2367
        traceData(3) = 162
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControledUPC() As TextBox
        Dim control As New TextBox()
        edUPC = control
        control.ApplyStyleSheetSkin(Me)
        ' Must stay equal to Label5's AssociatedControlID.
        control.ID = Global.A.M.A(129075)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        control.EnableViewState = False
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 2529
        traceData(3) = 111
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral11() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(97612))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 2640
        traceData(3) = 57
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlLabel6() As Label
        ' Unlike most labels here, it leaves view state on, so a caption changed from code
        ' survives a postback.
        Dim control As New Label()
        Label6 = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(72290)
        control.Text = Global.A.M.A(129086)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        ' Matches edNotes's ID key. In divC1 the label and the notes box are separated by
        ' BuildLiteral12.
        control.AssociatedControlID = Global.A.M.A(100593)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 2697
        traceData(3) = 142
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral12() As LiteralControl
        ' Same text key as BuildLiteral16, 17, 20 and 24. Each sits directly after a label and
        ' before the next control.
        Dim control As New LiteralControl(Global.A.M.A(45723))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 2839
        traceData(3) = 14
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControledNotes() As TextBox
        Dim control As New TextBox()
        edNotes = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(100593)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        control.EnableViewState = False
        ' Rows applies only in multi-line mode. Together with the next line, this renders an area
        ' ten lines high instead of a single-line input.
        control.Rows = 10
        control.TextMode = TextBoxMode.MultiLine
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 2853
        traceData(3) = 140
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral13() As LiteralControl
        ' Last child of divC1. It uses the same key as BuildLiteral25, the last child of divC2.
        Dim control As New LiteralControl(Global.A.M.A(98409))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 2993
        traceData(3) = 22
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControldivC1() As HtmlGenericControl
        ' First field column. The order of the builder calls below is the order of the fields on
        ' the page: active flag, name, model number, category, vendor, UPC, notes.
        Dim control As New HtmlGenericControl(Global.A.M.A(45769))
        divC1 = control
        control.TemplateControl = Me
        control.ID = Global.A.M.A(98454)
        ' Each builder assigns its page member while it runs. By the time divC1 is returned, every
        ' member for this column is set.
        Dim literal1 As LiteralControl = BuildLiteral5()
        Dim parser As IParserAccessor = control
        ' AddParsedSubObject appends the child to this element's collection rather than to the
        ' page.
        parser.AddParsedSubObject(literal1)
        Dim activeCheckBox As CheckBox = BuildControlckActive()
        parser.AddParsedSubObject(activeCheckBox)
        Dim literal2 As LiteralControl = BuildLiteral6()
        parser.AddParsedSubObject(literal2)
        Dim nameLabel As Label = BuildControlLabel2()
        parser.AddParsedSubObject(nameLabel)
        Dim nameTextBox As TextBox = BuildControledName()
        parser.AddParsedSubObject(nameTextBox)
        Dim literal3 As LiteralControl = BuildLiteral7()
        parser.AddParsedSubObject(literal3)
        Dim modelNumberLabel As Label = BuildControlLabel4()
        parser.AddParsedSubObject(modelNumberLabel)
        Dim modelNumberTextBox As TextBox = BuildControledModelNumber()
        parser.AddParsedSubObject(modelNumberTextBox)
        Dim literal4 As LiteralControl = BuildLiteral8()
        parser.AddParsedSubObject(literal4)
        Dim categoryButton As LinkButton = BuildControlbtnCategoryID()
        parser.AddParsedSubObject(categoryButton)
        Dim categoryComboBox As Telerik.Web.UI.RadComboBox = BuildControlcbUnitModelCategoryID()
        parser.AddParsedSubObject(categoryComboBox)
        Dim literal5 As LiteralControl = BuildLiteral9()
        parser.AddParsedSubObject(literal5)
        Dim vendorButton As LinkButton = BuildControlbtnVendor()
        parser.AddParsedSubObject(vendorButton)
        Dim vendorComboBox As Telerik.Web.UI.RadComboBox = BuildControlcbVendor()
        parser.AddParsedSubObject(vendorComboBox)
        Dim literal6 As LiteralControl = BuildLiteral10()
        parser.AddParsedSubObject(literal6)
        Dim upcLabel As Label = BuildControlLabel5()
        parser.AddParsedSubObject(upcLabel)
        Dim upcTextBox As TextBox = BuildControledUPC()
        parser.AddParsedSubObject(upcTextBox)
        Dim literal7 As LiteralControl = BuildLiteral11()
        parser.AddParsedSubObject(literal7)
        Dim notesLabel As Label = BuildControlLabel6()
        parser.AddParsedSubObject(notesLabel)
        Dim literal8 As LiteralControl = BuildLiteral12()
        parser.AddParsedSubObject(literal8)
        Dim notesTextBox As TextBox = BuildControledNotes()
        parser.AddParsedSubObject(notesTextBox)
        Dim literal9 As LiteralControl = BuildLiteral13()
        parser.AddParsedSubObject(literal9)
        ' Reported after all of its children, so trace entries for the children come before the
        ' one for their container.
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 629
        traceData(3) = 2392
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral14() As LiteralControl
        ' Same text key as BuildLiteral1. It separates divC1 from divC2 in the content template.
        Dim control As New LiteralControl(Global.A.M.A(23893))
        control.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 3021
        traceData(3) = 6
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral15() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(97467))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 3058
        traceData(3) = 41
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlLabel1() As Label
        Dim control As New Label()
        Label1 = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(53349)
        control.EnableViewState = False
        ' This label has no AssociatedControlID, so it renders as plain text that is not tied to
        ' any input.
        control.Text = Global.A.M.A(129135)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 3099
        traceData(3) = 145
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral16() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(45723))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 3244
        traceData(3) = 14
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlLabel3() As Label
        Dim control As New Label()
        ' Neither AssociatedControlID nor EnableViewState = False is set here, so a caption set
        ' from code is kept across postbacks.
        Label3 = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(55420)
        control.Text = Global.A.M.A(125789)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 3258
        traceData(3) = 99
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral17() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(45723))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 3357
        traceData(3) = 14
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControldtIntroducedDate() As Telerik.Web.UI.RadDateTimePicker
        Dim control As New Telerik.Web.UI.RadDateTimePicker()
        dtIntroducedDate = control
        DirectCast(control, Control).ApplyStyleSheetSkin(Me)
        DirectCast(control, Control).ID = Global.A.M.A(129202)
        ' SharedCalendarID and SharedTimeViewID use the same keys as the IDs of rc1 and rt1. This
        ' picker therefore reuses those two popups instead of creating its own, and
        ' dtDiscontinuedDate points at the same pair.
        DirectCast(control, Telerik.Web.UI.RadDatePicker).SharedCalendarID = Global.A.M.A(85923)
        ' The cast on the previous line only selects the inherited SharedCalendarID property,
        ' while SharedTimeViewID is set directly on the date-time picker type.
        control.SharedTimeViewID = Global.A.M.A(85930)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 3371
        traceData(3) = 169
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral18() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(97612))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 3540
        traceData(3) = 57
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlckDiscontinued() As CheckBox
        Dim control As New CheckBox()
        ' Built like ckActive: skin first, then explicit settings, with view state off.
        ckDiscontinued = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(129235)
        control.Text = Global.A.M.A(129264)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        control.EnableViewState = False
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 3597
        traceData(3) = 144
        traceData(4) = False
        ' Slot 4 is False, as for every server control built in this file.
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral19() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(97612))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 3741
        traceData(3) = 57
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlLabel7() As Label
        Dim control As New Label()
        Label7 = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(97887)
        control.EnableViewState = False
        control.Text = Global.A.M.A(129327)
        ' Plain caption with no AssociatedControlID. It sits before the discontinued date picker
        ' rather than being linked to it.
        control.Width = New Unit(100.0R, UnitType.Percentage)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 3798
        traceData(3) = 147
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral20() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(45723))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 3945
        traceData(3) = 14
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControldtDiscontinuedDate() As Telerik.Web.UI.RadDateTimePicker
        Dim control As New Telerik.Web.UI.RadDateTimePicker()
        dtDiscontinuedDate = control
        DirectCast(control, Control).ApplyStyleSheetSkin(Me)
        DirectCast(control, Control).ID = Global.A.M.A(129398)
        ' Same calendar and time-view keys as dtIntroducedDate, so both pickers share one calendar
        ' and one time view.
        DirectCast(control, Telerik.Web.UI.RadDatePicker).SharedCalendarID = Global.A.M.A(85923)
        control.SharedTimeViewID = Global.A.M.A(85930)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 3959
        traceData(3) = 171
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral21() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(97612))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 4130
        traceData(3) = 57
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlckLifeTimeWarranty() As CheckBox
        Dim control As New CheckBox()
        ckLifeTimeWarranty = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(102486)
        control.Text = Global.A.M.A(129435)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        ' With view state off, a Checked value set from code must be assigned again on each
        ' request that relies on it.
        control.EnableViewState = False
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 4187
        traceData(3) = 152
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral22() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(97612))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 4339
        traceData(3) = 57
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlLabel18() As Label
        Dim control As New Label()
        Label18 = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(98116)
        control.EnableViewState = False
        control.Text = Global.A.M.A(129506)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        ' Matches edWarrantyLength's ID key, linking the label to that box.
        control.AssociatedControlID = Global.A.M.A(102641)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 4396
        traceData(3) = 185
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControledWarrantyLength() As TextBox
        Dim control As New TextBox()
        edWarrantyLength = control
        control.ApplyStyleSheetSkin(Me)
        ' Must stay equal to Label18's AssociatedControlID. No validator or numeric input mode is
        ' set here, so the box accepts any text.
        control.ID = Global.A.M.A(102641)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        control.EnableViewState = False
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 4581
        traceData(3) = 122
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral23() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(97612))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 4703
        traceData(3) = 57
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlLabel19() As Label
        Dim control As New Label()
        Label19 = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(98193)
        ' No AssociatedControlID, so this caption is not linked to edWarrantyTerms, even though it
        ' is the next input.
        control.Text = Global.A.M.A(129573)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 4760
        traceData(3) = 104
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral24() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(45723))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 4864
        traceData(3) = 14
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControledWarrantyTerms() As TextBox
        Dim control As New TextBox()
        edWarrantyTerms = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = Global.A.M.A(102745)
        control.Width = New Unit(100.0R, UnitType.Percentage)
        control.EnableViewState = False
        ' Ten-row multi-line area, configured the same way as edNotes.
        control.Rows = 10
        control.TextMode = TextBoxMode.MultiLine
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 4878
        traceData(3) = 148
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral25() As LiteralControl
        ' Last child of divC2, with the same key as BuildLiteral13 at the end of divC1.
        Dim control As New LiteralControl(Global.A.M.A(98409))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 5026
        traceData(3) = 22
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControldivC2() As HtmlGenericControl
        ' Second field column, built the same way as divC1. Order: two captions, introduced date,
        ' discontinued flag and date, lifetime warranty, warranty length, warranty terms.
        Dim control As New HtmlGenericControl(Global.A.M.A(45769))
        divC2 = control
        control.TemplateControl = Me
        control.ID = Global.A.M.A(98871)
        ' Starts with the same text key as divC1's first literal.
        Dim literal1 As LiteralControl = BuildLiteral15()
        Dim parser As IParserAccessor = control
        parser.AddParsedSubObject(literal1)
        Dim label1Control As Label = BuildControlLabel1()
        parser.AddParsedSubObject(label1Control)
        Dim literal2 As LiteralControl = BuildLiteral16()
        parser.AddParsedSubObject(literal2)
        Dim label3Control As Label = BuildControlLabel3()
        parser.AddParsedSubObject(label3Control)
        Dim literal3 As LiteralControl = BuildLiteral17()
        parser.AddParsedSubObject(literal3)
        Dim introducedDatePicker As Telerik.Web.UI.RadDateTimePicker = BuildControldtIntroducedDate()
        parser.AddParsedSubObject(introducedDatePicker)
        Dim literal4 As LiteralControl = BuildLiteral18()
        parser.AddParsedSubObject(literal4)
        Dim discontinuedCheckBox As CheckBox = BuildControlckDiscontinued()
        parser.AddParsedSubObject(discontinuedCheckBox)
        Dim literal5 As LiteralControl = BuildLiteral19()
        parser.AddParsedSubObject(literal5)
        Dim label7Control As Label = BuildControlLabel7()
        parser.AddParsedSubObject(label7Control)
        Dim literal6 As LiteralControl = BuildLiteral20()
        parser.AddParsedSubObject(literal6)
        Dim discontinuedDatePicker As Telerik.Web.UI.RadDateTimePicker = BuildControldtDiscontinuedDate()
        parser.AddParsedSubObject(discontinuedDatePicker)
        Dim literal7 As LiteralControl = BuildLiteral21()
        parser.AddParsedSubObject(literal7)
        Dim lifeTimeWarrantyCheckBox As CheckBox = BuildControlckLifeTimeWarranty()
        parser.AddParsedSubObject(lifeTimeWarrantyCheckBox)
        Dim literal8 As LiteralControl = BuildLiteral22()
        parser.AddParsedSubObject(literal8)
        Dim label18Control As Label = BuildControlLabel18()
        parser.AddParsedSubObject(label18Control)
        Dim warrantyLengthTextBox As TextBox = BuildControledWarrantyLength()
        parser.AddParsedSubObject(warrantyLengthTextBox)
        Dim literal9 As LiteralControl = BuildLiteral23()
        parser.AddParsedSubObject(literal9)
        Dim label19Control As Label = BuildControlLabel19()
        parser.AddParsedSubObject(label19Control)
        Dim literal10 As LiteralControl = BuildLiteral24()
        parser.AddParsedSubObject(literal10)
        Dim warrantyTermsTextBox As TextBox = BuildControledWarrantyTerms()
        parser.AddParsedSubObject(warrantyTermsTextBox)
        Dim literal11 As LiteralControl = BuildLiteral25()
        parser.AddParsedSubObject(literal11)
        ' Reported after all of its children, as with divC1.
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 3027
        traceData(3) = 2027
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral26() As LiteralControl
        ' Same text key as BuildLiteral1. It separates divC2 from CustomFields.
        Dim control As New LiteralControl(Global.A.M.A(23893))
        control.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 5054
        traceData(3) = 6
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral27() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(37583))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 5121
        traceData(3) = 10
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlphCustom() As PlaceHolder
        ' Starts with no children and keeps view state on, unlike phErrors. Any content it shows
        ' has to be added from code.
        Dim control As New PlaceHolder()
        phCustom = control
        control.ID = Global.A.M.A(96740)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 5131
        traceData(3) = 64
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral28() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(23893))
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 5195
        traceData(3) = 6
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlCustomFields() As HtmlGenericControl
        Dim control As New HtmlGenericControl(Global.A.M.A(45769))
        CustomFields = control
        control.TemplateControl = Me
        ' Same attribute name key as divError, but with the value key 61579.
        CType(control, IAttributeAccessor).SetAttribute(Global.A.M.A(45793), Global.A.M.A(61579))
        control.ID = Global.A.M.A(96757)
        Dim literal1 As LiteralControl = BuildLiteral27()
        Dim parser As IParserAccessor = control
        parser.AddParsedSubObject(literal1)
        Dim placeHolder1 As PlaceHolder = BuildControlphCustom()
        ' The placeholder sits between two literals, so content added to phCustom renders inside
        ' this element.
        parser.AddParsedSubObject(placeHolder1)
        Dim literal2 As LiteralControl = BuildLiteral28()
        parser.AddParsedSubObject(literal2)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 5060
        traceData(3) = 147
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral29() As LiteralControl
        ' Text key used only here. It precedes the shared time view at the end of the content
        ' template.
        Dim control As New LiteralControl(Global.A.M.A(125210))
        control.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 5207
        traceData(3) = 12
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlrt1() As Telerik.Web.UI.RadTimeView
        ' Its ID key equals SharedTimeViewID on both date pickers, making it the single time view
        ' they share. It is added to the tree after the pickers that refer to it.
        Dim control As New Telerik.Web.UI.RadTimeView()
        rt1 = control
        DirectCast(control, Control).TemplateControl = Me
        DirectCast(control, Control).ApplyStyleSheetSkin(Me)
        DirectCast(control, Control).ID = Global.A.M.A(85930)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 5219
        traceData(3) = 47
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral30() As LiteralControl
        Dim control As New LiteralControl(Global.A.M.A(23893))
        control.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 5266
        traceData(3) = 6
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlrc1() As Telerik.Web.UI.RadCalendar
        ' Its ID key equals SharedCalendarID on both date pickers, so this one calendar serves
        ' both of them.
        Dim control As New Telerik.Web.UI.RadCalendar()
        rc1 = control
        DirectCast(control, Control).TemplateControl = Me
        DirectCast(control, Control).ApplyStyleSheetSkin(Me)
        DirectCast(control, Control).ID = Global.A.M.A(85923)
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 5272
        traceData(3) = 47
        traceData(4) = False
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildLiteral31() As LiteralControl
        ' Same text key as the literal that BuildControlTree adds directly to the page.
        Dim control As New LiteralControl(Global.A.M.A(2401))
        control.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = control
        traceData(2) = 5319
        traceData(3) = 2
        traceData(4) = True
        Me.SetTraceData(traceData)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildContentTemplate(ByVal container As Control)
        Dim literal1 As LiteralControl = Me.BuildLiteral1()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(literal1)
        ' Building divError also builds and assigns phErrors. Because containers build their own
        ' children, each call here yields a complete subtree.
        Dim errorDiv As HtmlGenericControl = BuildControldivError()
        parser.AddParsedSubObject(errorDiv)
        Dim literal2 As LiteralControl = BuildLiteral4()
        parser.AddParsedSubObject(literal2)
        Dim firstColumnDiv As HtmlGenericControl = BuildControldivC1()
        parser.AddParsedSubObject(firstColumnDiv)
        Dim literal3 As LiteralControl = BuildLiteral14()
        parser.AddParsedSubObject(literal3)
        Dim secondColumnDiv As HtmlGenericControl = BuildControldivC2()
        parser.AddParsedSubObject(secondColumnDiv)
        Dim literal4 As LiteralControl = BuildLiteral26()
        parser.AddParsedSubObject(literal4)
        Dim customFieldsDiv As HtmlGenericControl = BuildControlCustomFields()
        parser.AddParsedSubObject(customFieldsDiv)
        Dim literal5 As LiteralControl = BuildLiteral29()
        parser.AddParsedSubObject(literal5)
        ' The time view and calendar come last, after both columns whose pickers refer to them by
        ' ID key.
        Dim timeView As Telerik.Web.UI.RadTimeView = BuildControlrt1()
        parser.AddParsedSubObject(timeView)
        Dim literal6 As LiteralControl = BuildLiteral30()
        parser.AddParsedSubObject(literal6)
        Dim calendar As Telerik.Web.UI.RadCalendar = BuildControlrc1()
        parser.AddParsedSubObject(calendar)
        Dim literal7 As LiteralControl = BuildLiteral31()
        parser.AddParsedSubObject(literal7)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildControlTree(ByVal target As unitmodeledit_aspx)
        ' MasterPageFile can only be set up to the PreInit stage, and FrameworkInitialize runs
        ' before that, which is early enough. The key matches the second file dependency listed in
        ' the constructor.
        target.MasterPageFile = Global.A.M.A(52694)
        target.Title = ""
        ' Turns off ASP.NET event validation, so posted values that were not rendered by the
        ' server do not raise a validation error.
        target.EnableEventValidation = False
        ' Runs before the content template is registered, so culture settings are applied before
        ' any controls are built.
        InitializeCulture()
        ' Building is deferred: BuildContentTemplate runs only when the master page instantiates
        ' this template into the placeholder named by the first argument.
        AddContentTemplate(Global.A.M.A(51967), New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.BuildContentTemplate)))
        Dim parser As IParserAccessor = target
        ' Added directly to the page, outside the content template, after the template has been
        ' registered.
        parser.AddParsedSubObject(New LiteralControl(Global.A.M.A(2401)))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        ' The base class initializes first. The tree is built next, and the shared dependencies
        ' from the constructor are registered last.
        MyBase.FrameworkInitialize()
        Me.BuildControlTree(Me)
        AddWrappedFileDependencies(_fileDependencies)
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' Returns the same constant for every instance. ASP.NET uses this value when validating
        ' view state, so it must not vary between requests.
        Return 2106408713
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        ' Only delegates. The whole page life cycle, including the call to FrameworkInitialize,
        ' runs inside the base implementation.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
