Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
  <System.Runtime.CompilerServices.CompilerGlobalScope()>
  Public Class memocomposer_aspx
    Inherits MemoComposer

    Public Sub New()
      Me.AppRelativeVirtualPath = "~/memocomposer.aspx"
      Server.ScriptTimeout = 30000000
    End Sub

    Private Function BuildLiteral1() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildLiteral2() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildLiteralTitleText() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildTitle() As HtmlTitle
      Dim ctrl As New HtmlTitle()
      Dim titleText As LiteralControl = BuildLiteralTitleText()
      Dim parser As IParserAccessor = ctrl
      parser.AddParsedSubObject(titleText)
      Return ctrl
    End Function

    Private Function BuildHead() As HtmlHead
      Dim ctrl As New HtmlHead("head")
      Dim title As HtmlTitle = BuildTitle()
      Dim parser As IParserAccessor = ctrl
      parser.AddParsedSubObject(title)
      Return ctrl
    End Function

    Private Function BuildLiteralAfterHead() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildLiteralFormStart() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildRsm() As RadScriptManager
      Dim ctrl As New RadScriptManager()
      rsm = ctrl
      ctrl.ID = "rsm"
      Return ctrl
    End Function

    Private Function BuildLiteralAfterRsm() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildRfd() As RadFormDecorator
      Dim ctrl As New RadFormDecorator()
      rfd = ctrl
      ctrl.ApplyStyleSheetSkin(Me)
      ctrl.ID = "rfd"
      Return ctrl
    End Function

    Private Function BuildLiteralAfterRfd() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildRadMenuItem10() As RadMenuItem
      Dim ctrl As New RadMenuItem()
      RadMenuItem10 = ctrl
      ctrl.ApplyStyleSheetSkin(Me)
      ctrl.ImageUrl = ""
      ctrl.Value = ""
      ctrl.ToolTip = ""
      Return ctrl
    End Function

    Private Sub BuildMenuItems(ByVal items As RadMenuItemCollection)
      Dim item As RadMenuItem = BuildRadMenuItem10()
      items.Add(item)
    End Sub

    Private Function BuildMnu() As RadMenu
      Dim ctrl As New RadMenu()
      mnu = ctrl
      ctrl.ApplyStyleSheetSkin(Me)
      ctrl.ID = "mnu"
      ctrl.Width = New Unit(99, UnitType.Percentage)
      BuildMenuItems(ctrl.Items)
      AddHandler ctrl.ItemClick, AddressOf mnu_ItemClick
      Return ctrl
    End Function

    Private Function BuildLiteralAfterMenu() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildLiteralRequiredText() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildLblRequired() As Label
      Dim ctrl As New Label()
      lblRequired = ctrl
      ctrl.ApplyStyleSheetSkin(Me)
      ctrl.ID = "lblRequired"
      ctrl.Font.Bold = True
      ctrl.Font.Size = New FontUnit(New Unit(2, UnitType.Em))
      ctrl.ForeColor = System.Drawing.Color.Red
      ctrl.Visible = False
      Dim requiredText As LiteralControl = BuildLiteralRequiredText()
      Dim parser As IParserAccessor = ctrl
      parser.AddParsedSubObject(requiredText)
      Return ctrl
    End Function

    Private Function BuildLiteralAfterRequired() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildLiteralToText() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildLbTo() As LinkButton
      Dim ctrl As New LinkButton()
      lbTo = ctrl
      ctrl.ApplyStyleSheetSkin(Me)
      ctrl.ID = "lbTo"
      ctrl.Width = New Unit(50, UnitType.Percentage)
      ctrl.Font.Bold = True
      ctrl.Font.Size = New FontUnit(New Unit(1.2F, UnitType.Em))
      Dim toText As LiteralControl = BuildLiteralToText()
      Dim parser As IParserAccessor = ctrl
      parser.AddParsedSubObject(toText)
      Return ctrl
    End Function

    Private Function BuildLiteralAfterTo() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildLblRecipients() As Label
      Dim ctrl As New Label()
      lblRecipients = ctrl
      ctrl.ApplyStyleSheetSkin(Me)
      ctrl.ID = "lblRecipients"
      ctrl.Width = New Unit(99, UnitType.Percentage)
      ctrl.EnableViewState = False
      ctrl.Font.Italic = True
      ctrl.Font.Bold = True
      Return ctrl
    End Function

    Private Function BuildLiteralAfterRecipients() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildLabel2() As Label
      Dim ctrl As New Label()
      Label2 = ctrl
      ctrl.ApplyStyleSheetSkin(Me)
      ctrl.ID = "Label2"
      ctrl.EnableViewState = False
      ctrl.Text = ""
      ctrl.Width = New Unit(99, UnitType.Percentage)
      ctrl.AssociatedControlID = "edSubject"
      Return ctrl
    End Function

    Private Function BuildLiteralAfterLabel2() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildEdSubject() As TextBox
      Dim ctrl As New TextBox()
      edSubject = ctrl
      ctrl.ApplyStyleSheetSkin(Me)
      ctrl.ID = "edSubject"
      ctrl.Width = New Unit(99, UnitType.Percentage)
      ctrl.EnableViewState = False
      Return ctrl
    End Function

    Private Function BuildLiteralAfterSubject() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildLabel1() As Label
      Dim ctrl As New Label()
      Label1 = ctrl
      ctrl.ApplyStyleSheetSkin(Me)
      ctrl.ID = "Label1"
      ctrl.EnableViewState = False
      ctrl.Text = ""
      ctrl.Width = New Unit(99, UnitType.Percentage)
      ctrl.AssociatedControlID = "edMessage"
      Return ctrl
    End Function

    Private Function BuildLiteralAfterLabel1() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildEdMessage() As TextBox
      Dim ctrl As New TextBox()
      edMessage = ctrl
      ctrl.ApplyStyleSheetSkin(Me)
      ctrl.ID = "edMessage"
      ctrl.Width = New Unit(99, UnitType.Percentage)
      ctrl.EnableViewState = False
      ctrl.Rows = 40
      ctrl.TextMode = TextBoxMode.MultiLine
      Return ctrl
    End Function

    Private Function BuildLiteralAfterMessage() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildRwMemoTo() As RadWindow
      Dim ctrl As New RadWindow()
      rwMemoTo = ctrl
      ctrl.ApplyStyleSheetSkin(Me)
      ctrl.ID = "rwMemoTo"
      ctrl.Left = Unit.Empty
      ctrl.NavigateUrl = ""
      ctrl.OffsetElementID = "lbTo"
      ctrl.OpenerElementID = "lbTo"
      ctrl.Skin = ""
      ctrl.Title = ""
      ctrl.Top = Unit.Empty
      ctrl.Behaviors = WindowBehaviors.Close
      ctrl.Modal = True
      ctrl.VisibleStatusbar = False
      ctrl.Height = New Unit(400, UnitType.Pixel)
      ctrl.Width = New Unit(640, UnitType.Pixel)
      Return ctrl
    End Function

    Private Sub BuildWindows(ByVal windows As WindowCollection)
      Dim window As RadWindow = BuildRwMemoTo()
      windows.Add(window)
    End Sub

    Private Function BuildRwm() As RadWindowManager
      Dim ctrl As New RadWindowManager()
      rwm = ctrl
      ctrl.ApplyStyleSheetSkin(Me)
      ctrl.ID = "rwm"
      BuildWindows(ctrl.Windows)
      Return ctrl
    End Function

    Private Function BuildLiteralFormEnd() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Function BuildForm1() As HtmlForm
      Dim ctrl As New HtmlForm()
      form1 = ctrl
      ctrl.ID = "form1"
      Dim parser As IParserAccessor = ctrl
      parser.AddParsedSubObject(BuildLiteralFormStart())
      parser.AddParsedSubObject(BuildRsm())
      parser.AddParsedSubObject(BuildLiteralAfterRsm())
      parser.AddParsedSubObject(BuildRfd())
      parser.AddParsedSubObject(BuildLiteralAfterRfd())
      parser.AddParsedSubObject(BuildMnu())
      parser.AddParsedSubObject(BuildLiteralAfterMenu())
      parser.AddParsedSubObject(BuildLblRequired())
      parser.AddParsedSubObject(BuildLiteralAfterRequired())
      parser.AddParsedSubObject(BuildLbTo())
      parser.AddParsedSubObject(BuildLiteralAfterTo())
      parser.AddParsedSubObject(BuildLblRecipients())
      parser.AddParsedSubObject(BuildLiteralAfterRecipients())
      parser.AddParsedSubObject(BuildLabel2())
      parser.AddParsedSubObject(BuildLiteralAfterLabel2())
      parser.AddParsedSubObject(BuildEdSubject())
      parser.AddParsedSubObject(BuildLiteralAfterSubject())
      parser.AddParsedSubObject(BuildLabel1())
      parser.AddParsedSubObject(BuildLiteralAfterLabel1())
      parser.AddParsedSubObject(BuildEdMessage())
      parser.AddParsedSubObject(BuildLiteralAfterMessage())
      parser.AddParsedSubObject(BuildRwm())
      parser.AddParsedSubObject(BuildLiteralFormEnd())
      Return ctrl
    End Function

    Private Function BuildLiteralPageEnd() As LiteralControl
      Dim ctrl As New LiteralControl("")
      Return ctrl
    End Function

    Private Sub BuildControlTree(ByVal target As memocomposer_aspx)
      target.EnableEventValidation = False
      InitializeCulture()
      Dim parser As IParserAccessor = target
      parser.AddParsedSubObject(BuildLiteral1())
      parser.AddParsedSubObject(BuildLiteral2())
      parser.AddParsedSubObject(BuildHead())
      parser.AddParsedSubObject(BuildLiteralAfterHead())
      parser.AddParsedSubObject(BuildForm1())
      parser.AddParsedSubObject(BuildLiteralPageEnd())
    End Sub

    Protected Overrides Sub FrameworkInitialize()
      MyBase.FrameworkInitialize()
      BuildControlTree(Me)
    End Sub
  End Class
End Namespace
