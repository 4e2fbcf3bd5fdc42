' Host glue for the precompiled page classes: the URL maps to the page class in web.config
' (<httpHandlers>), so no build step tells the page which file it stands for. Where the compiled
' class names no app-relative path of its own (empty or a hidden-string placeholder), the page
' takes the path it was requested under, as the page's own file would have given it; its relative
' URLs (~/..., TemplateSourceDirectory) then resolve against the app root.
Public Class PagePathModule
    Implements System.Web.IHttpModule

    Public Sub Init(ByVal app As System.Web.HttpApplication) Implements System.Web.IHttpModule.Init
        AddHandler app.PreRequestHandlerExecute, AddressOf OnPreRequestHandlerExecute
    End Sub

    Private Sub OnPreRequestHandlerExecute(ByVal sender As Object, ByVal e As EventArgs)
        Dim ctx As System.Web.HttpContext = CType(sender, System.Web.HttpApplication).Context
        Dim page As System.Web.UI.TemplateControl = TryCast(ctx.Handler, System.Web.UI.TemplateControl)
        If page IsNot Nothing AndAlso Not (page.AppRelativeVirtualPath IsNot Nothing AndAlso page.AppRelativeVirtualPath.StartsWith("~/")) Then
            page.AppRelativeVirtualPath = ctx.Request.AppRelativeCurrentExecutionFilePath
        End If
    End Sub

    Public Sub Dispose() Implements System.Web.IHttpModule.Dispose
    End Sub
End Class
