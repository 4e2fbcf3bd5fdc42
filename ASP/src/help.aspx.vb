Imports GARRATO.GarroNex.BLL
Imports System.Data.SqlClient
Imports System.Text

Public Class help
    Inherits BaseThemePage

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Client and head office accounts are denied this page.
        If Util.CurrentUser.IsClientOrHeadOfficeAccount Then
            Util.Denied(Context)
        End If


        Me.Title = Util.LocaleText("Help")
        Dim sb As New StringBuilder
        sb.Append("&nbsp;Version ")
        sb.Append(Util.Version)
        sb.Append("<BR>")
        ' The update line is shown only when the hotfix number is above zero.
        If Util.HotfixVersion > 0 Then sb.Append("&nbsp;Update: (" & Util.HotfixVersion.ToString & ") ")
        sb.Append("&nbsp;Copyright ")
        sb.Append(" &#169; 2007 - 2014 Sample Vendor Co.")
        litVer.Text = sb.ToString
        ' Clearing the builder lets it be reused for the technical info.
        sb.Length = 0

        sb.Append("<BR>&nbsp;")
        sb.Append(Util.FullSupportInfo)
        sb.Append("<BR>&nbsp;")
        sb.Append(Util.FullSettingsInfo)
        litTechInfo.Text = sb.ToString

    End Sub

End Class
