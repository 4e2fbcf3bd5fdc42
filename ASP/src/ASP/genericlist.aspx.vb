Option Strict Off
Option Explicit On

Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

'''-------------------------------------------------------------------------------------------------
''' <summary>   A generic list prototype  </summary>
'''-------------------------------------------------------------------------------------------------
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class genericlist_aspx
    Inherits GenericList
    Implements System.Web.IHttpHandler

    ''' <summary>
    ''' Shared across every instance in the application domain. The first constructed instance sets
    ''' it to True, and later instances then reuse the cached resource and dependency list instead
    ''' of reading them again.
    ''' </summary>
    Private Shared __initialized As Boolean

    Private Shared __stringResource As Object

    Private Shared __fileDependencies As Object

    ''' <summary>
    ''' Resolved once when the type is first used. If the helper cannot be found, this stays Nothing
    ''' and every __PageInspector_SetTraceData call below does nothing.
    ''' </summary>
    Private Shared __PageInspector_SetTraceData_Method As MethodInfo = __PageInspector_LoadHelper(Global.A.M.A(25258))

    <DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        ' The same string is also the first file dependency, so the page's own path is both its
        ' identity and a dependency.
        Me.AppRelativeVirtualPath = Global.A.M.A(49448)
        If (genericlist_aspx.__initialized = False) Then
            genericlist_aspx.__stringResource = Me.ReadStringResource()
            ' A VB array declared with upper bound 1 holds two elements, one for each dependency
            ' set below.
            Dim dependencies(1) As String
            dependencies(0) = Global.A.M.A(49448)
            dependencies(1) = Global.A.M.A(49485)
            genericlist_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            genericlist_aspx.__initialized = True
        End If
        ' ScriptTimeout is in seconds, so 30,000,000 allows a request to run for about 347 days
        ' (30,000,000 / 86,400). This effectively removes the timeout for this page.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returns Nothing, without throwing, when the helper type cannot be loaded. The two False
    ''' arguments to Type.GetType mean "do not throw on error" and "match the name
    ''' case-sensitively".
    ''' </summary>
    Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As MethodInfo
        Dim helpers As Type = Type.GetType(Global.A.M.A(23479), False, False)
        If (helpers IsNot Nothing) Then
            ' GetMethod(String) returns Nothing if no public method has that name. It throws
            ' AmbiguousMatchException if more than one overload matches.
            Return helpers.GetMethod(helperName)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The method is invoked with a Nothing target, so it must be Shared. The parameters array must
    ''' match its signature exactly, or Invoke throws.
    ''' </summary>
    Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
        If (__PageInspector_SetTraceData_Method IsNot Nothing) Then
            __PageInspector_SetTraceData_Method.Invoke(Nothing, parameters)
        End If
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control1() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(23137))
        ' An upper bound of 4 gives five slots. Slot 1 is never assigned and is passed as Nothing.
        ' Slots 2 to 4 are passed through as given.
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 320
        __parameters(3) = 170
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control4() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(39357))
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 524
        __parameters(3) = 13
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control3() As HtmlTitle
        Dim __ctrl As HtmlTitle = New HtmlTitle()
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control4()
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(__ctrl1)
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 517
        __parameters(3) = 28
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control2() As HtmlHead
        Dim __ctrl As HtmlHead = New HtmlHead(Global.A.M.A(23855))
        Dim __ctrl1 As HtmlTitle = Me.__BuildControl__control3()
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(__ctrl1)
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 490
        __parameters(3) = 64
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control5() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(23864))
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 554
        __parameters(3) = 14
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control6() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(23893))
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 600
        __parameters(3) = 6
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlrsm() As Telerik.Web.UI.RadScriptManager
        Dim __ctrl As Telerik.Web.UI.RadScriptManager = New Telerik.Web.UI.RadScriptManager()
        Me.rsm = __ctrl
        __ctrl.ID = Global.A.M.A(23906)
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 606
        __parameters(3) = 83
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control7() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(48575))
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 689
        __parameters(3) = 55
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlRadMenuItem2() As Telerik.Web.UI.RadMenuItem
        Dim __ctrl As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem()
        Me.RadMenuItem2 = __ctrl
        ' Applying the stylesheet skin before setting properties lets the values set below
        ' override the skin's values.
        __ctrl.ApplyStyleSheetSkin(Me)
        ' IAttributeAccessor writes a raw attribute that has no typed property on the item.
        CType(__ctrl, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(48686))
        __ctrl.Text = Global.A.M.A(48711)
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 1087
        __parameters(3) = 118
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlRadMenuItem3() As Telerik.Web.UI.RadMenuItem
        Dim __ctrl As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem()
        Me.RadMenuItem3 = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        CType(__ctrl, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(48728))
        __ctrl.Text = Global.A.M.A(48753)
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 1231
        __parameters(3) = 117
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlRadMenuItem4() As Telerik.Web.UI.RadMenuItem
        Dim __ctrl As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem()
        Me.RadMenuItem4 = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        CType(__ctrl, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(48768))
        __ctrl.Text = Global.A.M.A(48793)
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 1374
        __parameters(3) = 116
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Adds the three sub-items in a fixed order, and that order is the order they appear in the
    ''' menu.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control9(ByVal __ctrl As Telerik.Web.UI.RadMenuItemCollection)
        Dim __ctrl1 As Telerik.Web.UI.RadMenuItem = Me.__BuildControlRadMenuItem2()
        __ctrl.Add(__ctrl1)
        Dim __ctrl2 As Telerik.Web.UI.RadMenuItem = Me.__BuildControlRadMenuItem3()
        __ctrl.Add(__ctrl2)
        Dim __ctrl3 As Telerik.Web.UI.RadMenuItem = Me.__BuildControlRadMenuItem4()
        __ctrl.Add(__ctrl3)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControlRadMenuItem1() As Telerik.Web.UI.RadMenuItem
        Dim __ctrl As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem()
        Me.RadMenuItem1 = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        CType(__ctrl, IAttributeAccessor).SetAttribute(Global.A.M.A(45145), Global.A.M.A(48806))
        ' No Text is set on this top-level item, so it shows only its image. The value string
        ' doubles as its tooltip.
        __ctrl.ImageUrl = Global.A.M.A(48831)
        __ctrl.Value = Global.A.M.A(48876)
        __ctrl.ToolTip = Global.A.M.A(48876)
        ' The sub-items are attached after the parent's own properties are set, so they hang under
        ' this item.
        Me.__BuildControl__control9(__ctrl.Items)
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 865
        __parameters(3) = 695
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control8(ByVal __ctrl As Telerik.Web.UI.RadMenuItemCollection)
        Dim __ctrl1 As Telerik.Web.UI.RadMenuItem = Me.__BuildControlRadMenuItem1()
        __ctrl.Add(__ctrl1)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControlmnu() As Telerik.Web.UI.RadMenu
        Dim __ctrl As Telerik.Web.UI.RadMenu = New Telerik.Web.UI.RadMenu()
        Me.mnu = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = Global.A.M.A(45663)
        ' Stretches the menu to the full width of its container.
        __ctrl.Width = New Unit(100.0R, UnitType.Percentage)
        Me.__BuildControl__control8(__ctrl.Items)
        ' Menu clicks go to mnu_ItemClick. This is the only server-side event wired for the menu.
        AddHandler __ctrl.ItemClick, AddressOf Me.mnu_ItemClick
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 744
        __parameters(3) = 866
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control10() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(48915))
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 1610
        __parameters(3) = 30
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control11() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(37583))
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 1707
        __parameters(3) = 10
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlphErrors() As PlaceHolder
        Dim __ctrl As PlaceHolder = New PlaceHolder()
        Me.phErrors = __ctrl
        __ctrl.ID = Global.A.M.A(45752)
        ' With view state off, anything added to phErrors is gone on the next postback, so errors
        ' must be added again on every request that should show them.
        __ctrl.EnableViewState = False
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 1717
        __parameters(3) = 88
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control12() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(23893))
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 1805
        __parameters(3) = 6
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControldivError() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl(Global.A.M.A(45769))
        Me.divError = __ctrl
        __ctrl.ID = Global.A.M.A(45776)
        ' Sets a plain HTML attribute on the error container, bypassing any typed property.
        CType(__ctrl, IAttributeAccessor).SetAttribute(Global.A.M.A(45793), Global.A.M.A(45804))
        ' The error panel starts hidden. Hidden controls render nothing, including phErrors, until
        ' code makes divError visible.
        __ctrl.Visible = False
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control11()
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As PlaceHolder = Me.__BuildControlphErrors()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control12()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 1640
        __parameters(3) = 177
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control13() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(23893))
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 1817
        __parameters(3) = 6
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControllblGridTitle() As Label
        Dim __ctrl As Label = New Label()
        Me.lblGridTitle = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = Global.A.M.A(48976)
        __ctrl.Text = Global.A.M.A(49001)
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 1823
        __parameters(3) = 69
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control14() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(49012))
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 1892
        __parameters(3) = 34
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control18() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(49081))
        ' Controls built inside templates get the page as their TemplateControl, so relative paths
        ' and resources resolve against this page.
        __ctrl.TemplateControl = Me
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 2235
        __parameters(3) = 22
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control20() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(49126))
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 2379
        __parameters(3) = 77
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the link button inside the grid's command bar. Its CommandName reaches
    ''' Grid_ItemCommand when it is clicked.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control19() As LinkButton
        Dim __ctrl As LinkButton = New LinkButton()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = Global.A.M.A(2108)
        __ctrl.CommandName = Global.A.M.A(38779)
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control20()
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(__ctrl1)
        ' Visibility is decided at data-binding time, not at build time, because it depends on the
        ' grid's insert state.
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control19
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 2257
        __parameters(3) = 216
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    Public Sub __DataBinding__control19(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dataBindingExpressionBuilderTarget As LinkButton = CType(sender, LinkButton)
        Dim Container As Telerik.Web.UI.GridItem = CType(dataBindingExpressionBuilderTarget.BindingContainer, Telerik.Web.UI.GridItem)
        ' Hides the button while the grid shows an insert form, so it is only offered when no new
        ' row is being entered.
        dataBindingExpressionBuilderTarget.Visible = Not Grid.MasterTableView.IsItemInserted
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control21() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(49282))
        __ctrl.TemplateControl = Me
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 2473
        __parameters(3) = 18
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Template body for the command bar: a literal, the link button, then a literal. The order
    ''' here is the render order.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control17(ByVal __ctrl As Control)
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control18()
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As LinkButton = Me.__BuildControl__control19()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control21()
        __parser.AddParsedSubObject(__ctrl3)
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control24(ByVal __ctrl As TableItemStyle)
        ' Narrow fixed width for the image-only edit column header.
        __ctrl.Width = New Unit(16.0R, UnitType.Pixel)
    End Sub

    ''' <summary>
    ''' Edit, update, cancel and insert actions render as image buttons only. Every text is emptied,
    ''' so the images carry all the meaning.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control23() As Telerik.Web.UI.GridEditCommandColumn
        Dim __ctrl As Telerik.Web.UI.GridEditCommandColumn = New Telerik.Web.UI.GridEditCommandColumn()
        __ctrl.UniqueName = Global.A.M.A(8939)
        __ctrl.CancelImageUrl = Global.A.M.A(49319)
        __ctrl.CancelText = ""
        __ctrl.EditImageUrl = Global.A.M.A(49366)
        __ctrl.EditText = ""
        __ctrl.UpdateImageUrl = Global.A.M.A(49409)
        __ctrl.UpdateText = ""
        __ctrl.InsertText = ""
        ' Insert uses the same image string as Update, so both actions look the same.
        __ctrl.InsertImageUrl = Global.A.M.A(49409)
        __ctrl.ButtonType = Telerik.Web.UI.GridButtonColumnType.ImageButton
        Me.__BuildControl__control24(__ctrl.HeaderStyle)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control27() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(44096))
        __ctrl.TemplateControl = Me
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 3163
        __parameters(3) = 30
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control28() As Label
        Dim __ctrl As Label = New Label()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = Global.A.M.A(47619)
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 3193
        __parameters(3) = 53
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control29() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(44157))
        __ctrl.TemplateControl = Me
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 3246
        __parameters(3) = 26
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Read-only cell for the first template column: a label between two literals.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control26(ByVal __ctrl As Control)
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control27()
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As Label = Me.__BuildControl__control28()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control29()
        __parser.AddParsedSubObject(__ctrl3)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control31() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(44096))
        __ctrl.TemplateControl = Me
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 3331
        __parameters(3) = 30
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Dropdown shown in the edit form for the first template column. Its items are not declared
    ''' here and must be filled by code.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control32() As Telerik.Web.UI.RadComboBox
        Dim __ctrl As Telerik.Web.UI.RadComboBox = New Telerik.Web.UI.RadComboBox()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = Global.A.M.A(47585)
        ' Typing in the box highlights the first item that matches the typed text.
        __ctrl.MarkFirstMatch = True
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 3361
        __parameters(3) = 124
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control33() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(44157))
        __ctrl.TemplateControl = Me
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 3485
        __parameters(3) = 26
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control30(ByVal __ctrl As Control)
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control31()
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As Telerik.Web.UI.RadComboBox = Me.__BuildControl__control32()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control33()
        __parser.AddParsedSubObject(__ctrl3)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control25() As Telerik.Web.UI.GridTemplateColumn
        Dim __ctrl As Telerik.Web.UI.GridTemplateColumn = New Telerik.Web.UI.GridTemplateColumn()
        ' No value-extraction method is passed for either template. The grid therefore gets no
        ' automatic values from these templates, and edited values must be read from the controls
        ' directly.
        __ctrl.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control26), Nothing)
        __ctrl.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control30), Nothing)
        ' UniqueName and HeaderText share one string. Changing the header text here also changes
        ' the key used to look the column up.
        __ctrl.UniqueName = Global.A.M.A(47537)
        __ctrl.HeaderText = Global.A.M.A(47537)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control36() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(44096))
        __ctrl.TemplateControl = Me
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 3732
        __parameters(3) = 30
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control37() As Label
        Dim __ctrl As Label = New Label()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = Global.A.M.A(47602)
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 3762
        __parameters(3) = 52
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control38() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(44157))
        __ctrl.TemplateControl = Me
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 3814
        __parameters(3) = 26
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Read-only cell for the colour column: a label between two literals.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control35(ByVal __ctrl As Control)
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control36()
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As Label = Me.__BuildControl__control37()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control38()
        __parser.AddParsedSubObject(__ctrl3)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control40() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(44096))
        __ctrl.TemplateControl = Me
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 3899
        __parameters(3) = 30
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Colour picker shown in the edit form for the second template column.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control41() As GARRATO.CustomWebControls.AyColorPicker
        Dim __ctrl As GARRATO.CustomWebControls.AyColorPicker = New GARRATO.CustomWebControls.AyColorPicker()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = Global.A.M.A(47563)
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 3929
        __parameters(3) = 90
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control42() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(44157))
        __ctrl.TemplateControl = Me
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 4019
        __parameters(3) = 26
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control39(ByVal __ctrl As Control)
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control40()
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As GARRATO.CustomWebControls.AyColorPicker = Me.__BuildControl__control41()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control42()
        __parser.AddParsedSubObject(__ctrl3)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control34() As Telerik.Web.UI.GridTemplateColumn
        Dim __ctrl As Telerik.Web.UI.GridTemplateColumn = New Telerik.Web.UI.GridTemplateColumn()
        __ctrl.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control35), Nothing)
        __ctrl.EditItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control39), Nothing)
        ' The colour column shows no header text. Code finds the column only by its UniqueName.
        __ctrl.HeaderText = ""
        __ctrl.UniqueName = Global.A.M.A(47514)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Column order is fixed: edit buttons first, then the dropdown column, then the colour column.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control22(ByVal __ctrl As Telerik.Web.UI.GridColumnCollection)
        Dim __ctrl1 As Telerik.Web.UI.GridEditCommandColumn = Me.__BuildControl__control23()
        __ctrl.Add(__ctrl1)
        Dim __ctrl2 As Telerik.Web.UI.GridTemplateColumn = Me.__BuildControl__control25()
        __ctrl.Add(__ctrl2)
        Dim __ctrl3 As Telerik.Web.UI.GridTemplateColumn = Me.__BuildControl__control34()
        __ctrl.Add(__ctrl3)
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control16(ByVal __ctrl As Telerik.Web.UI.GridTableView)
        ' Replaces the grid's default command bar with the template built by
        ' __BuildControl__control17.
        __ctrl.CommandItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control17))
        ' Edit and insert open in a separate form below the row instead of editing cells inline,
        ' so the EditItemTemplates above are what the user sees.
        __ctrl.EditMode = Telerik.Web.UI.GridEditMode.EditForms
        ' The command bar, and with it the link button, renders below the rows.
        __ctrl.CommandItemDisplay = Telerik.Web.UI.GridCommandItemDisplay.Bottom
        Me.__BuildControl__control22(__ctrl.Columns)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControlGrid() As Telerik.Web.UI.RadGrid
        Dim __ctrl As Telerik.Web.UI.RadGrid = New Telerik.Web.UI.RadGrid()
        Me.Grid = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = Global.A.M.A(46366)
        ' Only the three declared columns appear. Fields in the data source get no columns of
        ' their own.
        __ctrl.AutoGenerateColumns = False
        Me.__BuildControl__control16(__ctrl.MasterTableView)
        ' The grid asks Grid_NeedDataSource for data whenever it must rebind, including after
        ' edit, insert and paging commands.
        AddHandler __ctrl.NeedDataSource, AddressOf Me.Grid_NeedDataSource
        ' Runs for each row as it binds, after the template controls exist, so values can be
        ' pushed into labels, the dropdown and the colour picker.
        AddHandler __ctrl.ItemDataBound, AddressOf Me.Grid_ItemDataBound
        ' All grid commands, including the command bar's link button, arrive here.
        AddHandler __ctrl.ItemCommand, AddressOf Me.Grid_ItemCommand
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 1926
        __parameters(3) = 2277
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control43() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(44249))
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 4203
        __parameters(3) = 18
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the form and its children in render order: script manager, menu, error panel, grid
    ''' title, then grid.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControlform1() As HtmlForm
        Dim __ctrl As HtmlForm = New HtmlForm()
        Me.form1 = __ctrl
        __ctrl.ID = Global.A.M.A(25102)
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control6()
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(__ctrl1)
        ' The script manager is added before the menu and grid, which rely on it being present on
        ' the page.
        Dim __ctrl2 As Telerik.Web.UI.RadScriptManager = Me.__BuildControlrsm()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control7()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As Telerik.Web.UI.RadMenu = Me.__BuildControlmnu()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As LiteralControl = Me.__BuildControl__control10()
        __parser.AddParsedSubObject(__ctrl5)
        Dim __ctrl6 As HtmlGenericControl = Me.__BuildControldivError()
        __parser.AddParsedSubObject(__ctrl6)
        Dim __ctrl7 As LiteralControl = Me.__BuildControl__control13()
        __parser.AddParsedSubObject(__ctrl7)
        Dim __ctrl8 As Label = Me.__BuildControllblGridTitle()
        __parser.AddParsedSubObject(__ctrl8)
        Dim __ctrl9 As LiteralControl = Me.__BuildControl__control14()
        __parser.AddParsedSubObject(__ctrl9)
        Dim __ctrl10 As Telerik.Web.UI.RadGrid = Me.__BuildControlGrid()
        __parser.AddParsedSubObject(__ctrl10)
        Dim __ctrl11 As LiteralControl = Me.__BuildControl__control43()
        __parser.AddParsedSubObject(__ctrl11)
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 568
        __parameters(3) = 3660
        __parameters(4) = False
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control44() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(Global.A.M.A(25113))
        Dim __parameters(4) As Object
        __parameters(0) = __ctrl
        __parameters(2) = 4228
        __parameters(3) = 20
        __parameters(4) = True
        Me.__PageInspector_SetTraceData(__parameters)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As genericlist_aspx)
        __ctrl.EnableEventValidation = False
        ' Culture is set up before any child control is built, so controls created below see the
        ' request's culture.
        Me.InitializeCulture()
        ' Top-level order is: leading literal, head, literal, form, trailing literal. Moving the
        ' form before the head changes the page structure.
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control1()
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As HtmlHead = Me.__BuildControl__control2()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control5()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As HtmlForm = Me.__BuildControlform1()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As LiteralControl = Me.__BuildControl__control44()
        __parser.AddParsedSubObject(__ctrl5)
    End Sub

    <DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(genericlist_aspx.__stringResource, 0)
        Me.__BuildControlTree(Me)
        ' Registers the cached file list, so the page is treated as out of date when any listed
        ' file changes.
        Me.AddWrappedFileDependencies(genericlist_aspx.__fileDependencies)
    End Sub

    <DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        ' A fixed value identifies this page type in view state. Changing it makes view state
        ' posted from earlier renderings of the page fail to match.
        Return 487694199
    End Function

    <DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
