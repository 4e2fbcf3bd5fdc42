''' <summary>
''' Code-behind of the edit master page (mastereditpage.master): the toolbar menu, the error area
''' and the message (toolbar click or print selection) it hands on to the content page.
''' </summary>
Public Class MasterEditPage
    Inherits System.Web.UI.MasterPage

    Protected WithEvents rsm As Telerik.Web.UI.RadScriptManager
    Protected WithEvents rfd As Telerik.Web.UI.RadFormDecorator
    Protected WithEvents rwm As Telerik.Web.UI.RadWindowManager
    Protected WithEvents RadMenuItem1 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem2 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem3 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem4 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem5 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem6 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem9 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem10 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents mnuDelete As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenu1 As Telerik.Web.UI.RadMenu
    Protected WithEvents phErrors As PlaceHolder
    Protected WithEvents divError As HtmlGenericControl
    Protected WithEvents cph As ContentPlaceHolder
    Protected WithEvents form1 As HtmlForm

    ''' <summary>Text of the confirmation asked before a delete (written into the page's script).</summary>
    Protected sDeletePrompt As String = ""

    Private _AyMessage As AYMessageEventArgs
    Private _AyMessageRead As Boolean

    ''' <summary>The toolbar menu; content pages add and hide items.</summary>
    Public ReadOnly Property Menu() As Telerik.Web.UI.RadMenu
        Get
            Return RadMenu1
        End Get
    End Property

    ''' <summary>
    ''' The message of this request: the toolbar item the user clicked (its value), or a print
    ''' selection ("kind,key" values). Read from the posted event so that it is known already when
    ''' the content page loads; Nothing when the request did not come from the toolbar.
    ''' </summary>
    Public ReadOnly Property AyMessage() As AYMessageEventArgs
        Get
            If Not _AyMessageRead Then
                _AyMessageRead = True
                If _AyMessage Is Nothing AndAlso Page.IsPostBack AndAlso RadMenu1 IsNot Nothing _
                   AndAlso Request.Form("__EVENTTARGET") = RadMenu1.UniqueID Then
                    Dim item As Telerik.Web.UI.RadMenuItem = FindItemByPath(Request.Form("__EVENTARGUMENT"))
                    If item IsNot Nothing Then _AyMessage = MessageFor(item)
                End If
            End If
            Return _AyMessage
        End Get
    End Property

    Private Function FindItemByPath(ByVal path As String) As Telerik.Web.UI.RadMenuItem
        Dim item As Telerik.Web.UI.RadMenuItem = Nothing
        Dim level As Telerik.Web.UI.RadMenuItemCollection = RadMenu1.Items
        For Each part As String In If(path, "").Split(":"c)
            Dim k As Integer
            If Not Integer.TryParse(part, k) OrElse level Is Nothing OrElse k < 0 OrElse k >= level.Count Then Return Nothing
            item = level(k)
            level = item.Items
        Next
        Return item
    End Function

    Private Shared Function MessageFor(ByVal item As Telerik.Web.UI.RadMenuItem) As AYMessageEventArgs
        If item.Value IsNot Nothing AndAlso item.Value.Contains(",") Then
            Return New AYMessageEventArgs(AYMessageType.Print, item.Value)
        End If
        Return New AYMessageEventArgs(AYMessageType.ToolBarClick, item.Value)
    End Function

    Protected Sub RadMenu1_ItemClick(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadMenuEventArgs)
        _AyMessage = MessageFor(e.Item)
        _AyMessageRead = True
    End Sub

    ''' <summary>Shows the given error text (broken rules) above the page; empty text hides it.</summary>
    Public Sub SetErrors(ByVal errors As String)
        If phErrors Is Nothing Then Return
        phErrors.Controls.Clear()
        If String.IsNullOrEmpty(errors) Then
            phErrors.Visible = False
            If divError IsNot Nothing Then divError.Visible = False
            Return
        End If
        phErrors.Visible = True
        If divError IsNot Nothing Then divError.Visible = True
        phErrors.Controls.Add(New LiteralControl(HttpUtility.HtmlEncode(errors).Replace(vbCrLf, "<br />").Replace(vbLf, "<br />")))
    End Sub


End Class
