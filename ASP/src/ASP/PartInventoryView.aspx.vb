Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports GARRATO.GarroNex.BLL

Namespace ASP
''' <summary>
''' Page class for PartInventoryView. It builds its controls in code and fills the fields that the
''' base class reads.
''' </summary>
Public Class partinventoryview_aspx
    Inherits PartInventoryView

    ''' <summary>
    ''' The tree is built here, before the page's Init stage, so the base class's handlers always
    ''' find rsm, rfd and litDetails already set.
    ''' </summary>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildControlTree()
    End Sub

    Private Sub BuildControlTree()
        Me.EnableEventValidation = False
        ' This runs before any child control is created, so the culture it sets is already in
        ' place while the controls are built.
        InitializeCulture()
        Dim parser As IParserAccessor = Me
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

    Private Function BuildDetailsLiteral() As Literal
        Dim details As New Literal()
        litDetails = details
        details.ID = "litDetails"
        ' PassThrough writes Text out unencoded, so anything assigned to litDetails.Text must
        ' already be HTML.
        details.Mode = LiteralMode.PassThrough
        Return details
    End Function

    Private Function BuildForm() As HtmlForm
        Dim form As New HtmlForm()
        form1 = form
        form.ID = "form1"
        Dim parser As IParserAccessor = form
        parser.AddParsedSubObject(New LiteralControl(""))
        ' The script manager has to stay ahead of the Telerik controls that follow it in the form.
        parser.AddParsedSubObject(BuildScriptManager())
        parser.AddParsedSubObject(New LiteralControl(""))
        parser.AddParsedSubObject(BuildFormDecorator())
        parser.AddParsedSubObject(New LiteralControl(""))
        parser.AddParsedSubObject(BuildDetailsLiteral())
        parser.AddParsedSubObject(New LiteralControl(""))
        Return form
    End Function
End Class
End Namespace
