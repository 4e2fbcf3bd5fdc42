Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports GARRATO.GarroNex.BLL
Imports Unit = System.Web.UI.WebControls.Unit

Namespace ASP
''' <summary>
''' Page class for MemoEdit. It builds the memo view's controls in code and fills the fields that
''' its base class works with.
''' </summary>
Public Class memoedit_aspx
    Inherits MemoEdit

    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildControlTree()
    End Sub

    Private Sub BuildControlTree()
        Me.EnableEventValidation = False
        ' This runs before any child control is created, so the culture it sets applies while the
        ' menu and labels are built.
        InitializeCulture()
        Dim parser As IParserAccessor = Me
        parser.AddParsedSubObject(New LiteralControl(""))
        parser.AddParsedSubObject(New LiteralControl(""))
        parser.AddParsedSubObject(BuildHead())
        parser.AddParsedSubObject(New LiteralControl(""))
        parser.AddParsedSubObject(BuildForm())
        parser.AddParsedSubObject(New LiteralControl(""))
    End Sub

    Private Function BuildTitle() As HtmlTitle
        Dim title As New HtmlTitle()
        Dim parser As IParserAccessor = title
        parser.AddParsedSubObject(New LiteralControl(""))
        Return title
    End Function

    Private Function BuildHead() As HtmlHead
        Dim head As New HtmlHead()
        Dim parser As IParserAccessor = head
        parser.AddParsedSubObject(BuildTitle())
        Return head
    End Function

    Private Function BuildScriptManager() As Telerik.Web.UI.RadScriptManager
        Dim manager As New Telerik.Web.UI.RadScriptManager()
        rsm = manager
        manager.ID = "rsm"
        Return manager
    End Function

    Private Function BuildFormDecorator() As Telerik.Web.UI.RadFormDecorator
        Dim decorator As New Telerik.Web.UI.RadFormDecorator()
        rfd = decorator
        decorator.ApplyStyleSheetSkin(Me)
        decorator.ID = "rfd"
        Return decorator
    End Function

    Private Function BuildPrintItem() As Telerik.Web.UI.RadMenuItem
        Dim item As New Telerik.Web.UI.RadMenuItem()
        print = item
        ' The skin is applied first, so the properties set below override anything the stylesheet
        ' theme supplies.
        item.ApplyStyleSheetSkin(Me)
        CType(item, IAttributeAccessor).SetAttribute("", "")
        item.Value = ""
        item.ImageUrl = ""
        item.ToolTip = ""
        Return item
    End Function

    Private Function BuildReplyItem() As Telerik.Web.UI.RadMenuItem
        Dim item As New Telerik.Web.UI.RadMenuItem()
        mnuReply = item
        item.ApplyStyleSheetSkin(Me)
        CType(item, IAttributeAccessor).SetAttribute("", "")
        item.ImageUrl = ""
        item.Value = ""
        item.ToolTip = ""
        Return item
    End Function

    Private Function BuildForwardItem() As Telerik.Web.UI.RadMenuItem
        Dim item As New Telerik.Web.UI.RadMenuItem()
        mnuForward = item
        item.ApplyStyleSheetSkin(Me)
        CType(item, IAttributeAccessor).SetAttribute("", "")
        item.ImageUrl = ""
        item.Value = ""
        item.ToolTip = ""
        Return item
    End Function

    Private Function BuildDeleteItem() As Telerik.Web.UI.RadMenuItem
        Dim item As New Telerik.Web.UI.RadMenuItem()
        mnuDelete = item
        item.ApplyStyleSheetSkin(Me)
        CType(item, IAttributeAccessor).SetAttribute("", "")
        item.ImageUrl = ""
        item.Value = ""
        item.ToolTip = ""
        Return item
    End Function

    ''' <summary>
    ''' Items appear in the order they are added here: print, reply, forward, delete.
    ''' </summary>
    Private Sub BuildMenuItems(ByVal items As Telerik.Web.UI.RadMenuItemCollection)
        items.Add(BuildPrintItem())
        items.Add(BuildReplyItem())
        items.Add(BuildForwardItem())
        items.Add(BuildDeleteItem())
    End Sub

    Private Function BuildMenu() As Telerik.Web.UI.RadMenu
        Dim menu As New Telerik.Web.UI.RadMenu()
        mnu = menu
        menu.ApplyStyleSheetSkin(Me)
        menu.ID = "mnu"
        menu.Width = New Unit(100.0, UnitType.Percentage)
        BuildMenuItems(menu.Items)
        ' A click on any of the four items posts back to the single handler mnu_ItemClick.
        AddHandler menu.ItemClick, AddressOf mnu_ItemClick
        Return menu
    End Function

    Private Function BuildHeaderLabel() As Label
        Dim header As New Label()
        lblHeader = header
        header.ApplyStyleSheetSkin(Me)
        header.ID = "lblHeader"
        header.Width = New Unit(100.0, UnitType.Percentage)
        ' Header text is not kept in view state, so it has to be set again on every request,
        ' postbacks included.
        header.EnableViewState = False
        Return header
    End Function

    Private Function BuildNotesTextBox() As TextBox
        Dim notes As New TextBox()
        tbNotes = notes
        notes.ApplyStyleSheetSkin(Me)
        notes.ID = "tbNotes"
        notes.Width = New Unit(100.0, UnitType.Percentage)
        ' Notes text is left out of view state. After a postback, only the value the browser
        ' submits comes back.
        notes.EnableViewState = False
        ' Rows takes effect only because TextMode is MultiLine, which gives a text area 40 rows
        ' high.
        notes.Rows = 40
        notes.TextMode = TextBoxMode.MultiLine
        Return notes
    End Function

    Private Function BuildForm() As HtmlForm
        Dim form As New HtmlForm()
        form1 = form
        form.ID = "form1"
        Dim parser As IParserAccessor = form
        parser.AddParsedSubObject(New LiteralControl(""))
        ' The script manager has to stay ahead of the decorator and the menu that follow it.
        parser.AddParsedSubObject(BuildScriptManager())
        parser.AddParsedSubObject(New LiteralControl(""))
        parser.AddParsedSubObject(BuildFormDecorator())
        parser.AddParsedSubObject(New LiteralControl(""))
        parser.AddParsedSubObject(BuildMenu())
        parser.AddParsedSubObject(New LiteralControl(""))
        parser.AddParsedSubObject(BuildHeaderLabel())
        parser.AddParsedSubObject(New LiteralControl(""))
        parser.AddParsedSubObject(BuildNotesTextBox())
        parser.AddParsedSubObject(New LiteralControl(""))
        Return form
    End Function
End Class
End Namespace
