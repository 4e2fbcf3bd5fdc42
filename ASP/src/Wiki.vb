Imports GARRATO.GarroNex.BLL

''' <summary>
''' Wiki page of an object (query string tid=type,id as TypeAndID.ToAyaURLQueryParameter writes it):
''' shows the page's content and its attached files; the edit button opens the page for editing
''' when the user may edit it.
''' </summary>
Public Class Wiki
    Inherits BaseThemePage

    Protected WithEvents wikipageid As HtmlInputHidden
    Protected WithEvents btnEdit As ImageButton
    Protected WithEvents rwUpload As Telerik.Web.UI.RadWindow
    Protected WithEvents litContent As Literal
    Protected WithEvents btnUpload As ImageButton
    Protected WithEvents litFiles As Literal
    Protected WithEvents form1 As HtmlForm
    Protected WithEvents RadScriptManager1 As Telerik.Web.UI.RadScriptManager

''' <summary>Text of the confirmation asked before a file is deleted (written into the page's script).</summary>
    Protected sDeletePrompt As String = ""

    Private mPage As WikiPage

    Private ReadOnly Property PageTID() As TypeAndID
        Get
            Return TypeAndID.ParseAyaURLQueryParameter(Request.QueryString("tid"))
        End Get
    End Property

    Private ReadOnly Property CurrentWikiPage() As WikiPage
        Get
            If mPage Is Nothing Then
                If Not String.IsNullOrEmpty(wikipageid.Value) Then
                    mPage = WikiPage.GetItem(New Guid(wikipageid.Value))
                Else
                    Dim tid As TypeAndID = PageTID
                    If tid Is Nothing Then Throw New ApplicationException(Util.LocaleText("Error.Object.NotFound"))
                    mPage = WikiPage.GetItem(tid)
                End If
            End If
            Return mPage
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim tid As TypeAndID = PageTID
        If tid IsNot Nothing AndAlso Not WikiPage.ShowWikiLink(tid) Then Util.Denied(Context)
        Util.Localize(Me.Page)
        sDeletePrompt = HttpUtility.JavaScriptStringEncode(Util.LocaleText("Common.Label.Delete"))
        Dim p As WikiPage = CurrentWikiPage
        wikipageid.Value = p.ID.ToString()
        Title = p.Title
        litContent.Text = p.GetContentAsWBIReadyHTML(False)
        litFiles.Text = p.GetFileListContentForWBI()
        Dim canEdit As Boolean = tid IsNot Nothing AndAlso WikiPage.CanEditWikiPage(tid)
        btnEdit.Visible = canEdit
        btnUpload.Visible = canEdit AndAlso AyaFile.CanWrite
    End Sub

    Protected Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        litContent.Text = CurrentWikiPage.GetContentAsWBIReadyHTML(True)
    End Sub

End Class
