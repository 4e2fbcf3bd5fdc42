Imports System.Web.UI

''' <summary>
''' Empty page used when a specific language file is not found, it avoids 404 pages
''' </summary>
Public Class todo
    Inherits BaseThemePage

    Protected form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
End Class
