Public Class sign
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(sender As Object, e As System.EventArgs)

        If Page.IsPostBack = False Then
            'HANDLE POSSIBLE EMBEDDED IMAGE DISPLAY
            'sign.aspx?id=sessionId causes the currently saved signature to be displayed, for simplicity sake also

            Dim clientTargetID = Page.Request("id")
            If clientTargetID IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(clientTargetID.ToString) Then
                Dim o As New GARRATO.GarroNex.BLL.AySignature(clientTargetID.ToString)
                If o.HasSignature Then
                    'THIS IS AN IMAGE ONLY REQUEST RETURN BINARY CONTENT
                    'Set the appropriate ContentType.
                    Response.ContentType = "image/png"
                    'Save the image to the OutputStream.
                    o.SignatureBitmap.Save(Response.OutputStream, System.Drawing.Imaging.ImageFormat.Png)
                    Response.End()


                End If

            End If

        End If

    End Sub

End Class
