Namespace ASP
Public Class global_asax
    Inherits System.Web.HttpApplication
    Private Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the application is started


    End Sub

    Private Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the application ends

    End Sub
    Private Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when an error occurs
        Dim Ex As Exception = Server.GetLastError()
        If Not Ex Is Nothing Then
            ' Unwraps to the innermost exception so the stored error is the root cause rather than
            ' a wrapper.
            While Not Ex.InnerException Is Nothing
                Ex = Ex.InnerException
            End While
            ' Kept in application state, shared by all users; each later error overwrites it.
            Application(A.M.A(22773)) = Ex
        End If
    End Sub

    Private Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the session is started

    End Sub

    Private Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the session ends

    End Sub

    ''' <summary>
    ''' Fetches the user identity from memory and sets it with BizIdentity authenticate request
    ''' </summary>
    ''' <remarks>Sets thread and HttpContext user objects to BizIdentity object</remarks>
    Protected Sub SetPrincipal()
        ' Not every request has session state, and without it there is no stored identity to
        ' restore.
        If (System.Web.HttpContext.Current.Session Is Nothing) Then
            Exit Sub
        End If
        If (System.Web.HttpContext.Current.Session(A.M.A(22800)) Is Nothing) Then
            'If no identity but the principal is authenticated then sign out and go to the login page
            If Threading.Thread.CurrentPrincipal.Identity.IsAuthenticated Then
                ' An authenticated user with no identity in session has lost the session; signing
                ' out keeps the forms ticket and session in step.
                System.Web.Security.FormsAuthentication.SignOut()
                'Redirect to login page
                Server.Transfer(A.M.A(22835))
            End If
        Else
            'Set identity
            Threading.Thread.CurrentPrincipal = CType(System.Web.HttpContext.Current.Session(A.M.A(22800)), System.Security.Principal.IPrincipal)
            ' Both are set because code may read either the thread principal or HttpContext.User.
            System.Web.HttpContext.Current.User = CType(System.Web.HttpContext.Current.Session(A.M.A(22800)), System.Security.Principal.IPrincipal)
        End If
    End Sub

    Protected Sub Application_PostAuthenticateRequest(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Protected Sub Application_AcquireRequestState(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Session state is first available at this stage, which is why the principal is restored
        ' here and not on authentication.
        Me.SetPrincipal()
    End Sub
End Class
End Namespace
