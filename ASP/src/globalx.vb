Imports GARRATO.GarroNex.BLL

Public Class globalx
    Inherits BaseThemePage

    Protected litlic As System.Web.UI.WebControls.Literal
    Protected form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Client and head office accounts are passed to Util.Denied before any text is built.
        If Util.CurrentUser.IsClientOrHeadOfficeAccount Then Util.Denied(Context)
        Me.Title = Util.LocaleText("WebInfo")

        Dim sb As New System.Text.StringBuilder
        ' The %email% placeholder in the text from AyaBizUtils.View is replaced with a fixed
        ' contact address before it fills the literal.
        sb.Append(AyaBizUtils.View().Replace("%email%", "support@vendor.example"))
        Me.litlic.Text = sb.ToString
    End Sub

End Class
