Partial Public Class AyaImage
    Implements System.Web.IHttpHandler, System.Web.SessionState.IReadOnlySessionState, System.Web.SessionState.IRequiresSessionState

    Public Sub ProcessRequest(ByVal context As System.Web.HttpContext) Implements System.Web.IHttpHandler.ProcessRequest
        Dim id As String = context.Request.QueryString(QUERYSTRING_ID)

        Dim idGuid As Guid = Guid.Empty

        ' A missing or empty id passes Guid.Empty on; a malformed id is not found.
        If Not String.IsNullOrEmpty(id) AndAlso Not Guid.TryParse(id, idGuid) Then
            context.Response.StatusCode = 404
            Exit Sub
        End If
        Util.WriteAyaImageToResponse(context.Response, idGuid)
    End Sub

    Public ReadOnly Property IsReusable() As Boolean Implements System.Web.IHttpHandler.IsReusable
        Get
            ' False, so a new handler instance serves each request.
            Return False
        End Get
    End Property
End Class
