Partial Public Class HandleError
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Server.ClearError()
        Dim x As Exception = Application("LastException")
        ' Removed once read, so reloading this page shows nothing until another exception is
        ' stored.
        Application.Remove("LastException")
        If x IsNot Nothing Then
            litError.Text = Server.HtmlEncode(x.Message)
            ' Encoding comes before the replace, so the inserted break tags stay unescaped.
            litStack.Text = Server.HtmlEncode(x.StackTrace).Replace(vbCrLf, "</BR>")

        End If

    End Sub

End Class
