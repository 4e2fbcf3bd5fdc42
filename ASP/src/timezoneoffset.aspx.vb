Imports System.Threading
Imports GARRATO.GarroNex.BLL

Partial Class TimeZoneOffset
    Inherits BaseEditPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Title = Thread.CurrentPrincipal.Identity.Name & " - " & Util.LocaleText("TimeZoneOffset")
        lblTimeZoneOffset.Text = Util.LocaleText("TimeZoneOffset")
        ' Without a time zone override the box stays empty.
        If Not Me.Page.IsPostBack Then
            If AyaBizUtils.OverrideTimeZone Then
                edTimeZoneOffset.Text = AyaBizUtils.TimeZoneOffset.ToString
            Else
                edTimeZoneOffset.Text = ""
            End If
        End If
    End Sub

    Protected Sub btnOK_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim myuser As User = Util.CurrentUser
        Dim tz As Decimal = New Decimal(0)
        ' TryParse uses the current culture. Text that does not parse, including empty text,
        ' clears the offset: "-5" stores -5 and "" stores Nothing.
        If Decimal.TryParse(Me.edTimeZoneOffset.Text, tz) Then
            myuser.TimeZoneOffset = tz
        Else
            myuser.TimeZoneOffset = Nothing
        End If
        ' Save returns the saved object, which replaces myuser.
        myuser = myuser.Save
        CloseMe()
    End Sub

End Class
