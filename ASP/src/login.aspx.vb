Imports System.Web
Imports GARRATO.GarroNex.BLL

Partial Public Class Login
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Initializes the business layer and checks the subscription status before the user
    ''' can log in; to really use any aspect of the system at all a login is required.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        'BOF: WBI - EMBEDDEDABBIT CODE
        'This is part of the WBI integration
        img_service_management.AlternateText = A.M.A(34484)
        'eof: WBI - EMBEDDEDABBIT CODE


        'Initialize BLL
        Try
            ' The business layer must be initialized before the subscription check and login. On
            ' failure an error page is written and the request ends.
            AyaBizUtils.Initialize()
        Catch ex As Exception
            'Test for missing auth pw problem and give nice error
            While ex.InnerException IsNot Nothing
                ex = ex.InnerException
            End While
            If ex.Message.Contains("Login failed") Then
                Response.Write(A.M.A(34604))
                Response.End()
                Exit Try
            End If


            Response.Write(A.M.A(34820))
            Response.Write(A.M.A(34988))
            Response.Write(A.M.A(35166))
            Response.Write(A.M.A(35229))
            ' The message is passed through StringWebify before it is written into the page.
            Response.Write(Util.StringWebify(ex.Message))
            Response.Write(A.M.A(35280))
            Response.End()
        End Try

        'Get subscription status
        Dim sStatus As String = AyaBizUtils.PluginSubscriptionStatus(A.M.A(35295), WBI.Timestamp.BuildAt)

        ' Only this status lets the page render. Any other status writes a message and ends the
        ' request.
        If sStatus = A.M.A(25028) Then
            'INSERT THE LOGIN CONTROL VENDOR CREDITS
            If AyaBizUtils.REGTO <> A.M.A(35350) Then
                ' REGTO is HTML-encoded before it goes into the literal.
                litcomp.Text = A.M.A(35393) & HttpUtility.HtmlEncode(AyaBizUtils.REGTO) & A.M.A(35631)
            Else
                litcomp.Text = ""
            End If
        Else
            Dim msg As String = ""
            If sStatus = A.M.A(35773) Then
                msg = A.M.A(35794) & WBI.Timestamp.BuildAt.ToString & A.M.A(35895) & AyaBizUtils.PluginSubscriptionDate(A.M.A(35295)).ToString & A.M.A(35992)
            Else
                msg = A.M.A(36186)
            End If
            Response.Write(A.M.A(36277) & msg & A.M.A(36286))
            Response.End()
        End If

        If Request.QueryString(A.M.A(36297)) IsNot Nothing Then
            Util.PageAddCustomContent(Me.Page, True)
        End If


        ' The page still renders here and only shows a notice.
        If AyaBizUtils.TrialExpired OrElse AyaBizUtils.LockedOut Then
            lit.Text = A.M.A(36302)
        End If

    End Sub
    Protected Sub btnLogin_Click1(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        'Get subscription status
        Dim sStatus As String = AyaBizUtils.PluginSubscriptionStatus(A.M.A(35295), WBI.Timestamp.BuildAt)

        If sStatus = A.M.A(25028) Then

            Dim sUsername As String = edUserName.Text
            Dim sPassword As String = edPassword.Text


            'Test for NO cache time out mode
            If sUsername = A.M.A(36373) AndAlso sPassword = A.M.A(36388) Then
                Me.lit.Text = A.M.A(36403)
                Exit Sub
            End If

            ' The session is cleared before login, so a previous user's cached data, such as the
            ' work order list, does not carry over.
            Session.Clear()
            AyaBizUtils.Login(sUsername, sPassword)
            ' A failed login leaves the page without a message from this handler.
            If System.Threading.Thread.CurrentPrincipal.Identity.IsAuthenticated Then
                'Store principle to session for use in logging for any html client updates during page request:
                Session(A.M.A(22800)) = System.Threading.Thread.CurrentPrincipal
                HttpContext.Current.User = CType(Session(A.M.A(22800)), System.Security.Principal.IPrincipal)
                'Now log the user in to the form:
                Dim tick As New System.Web.Security.FormsAuthenticationTicket(Util.CurrentUserID.ToString, False, Session.Timeout)
                Dim cook As New System.Web.HttpCookie(System.Web.Security.FormsAuthentication.FormsCookieName, System.Web.Security.FormsAuthentication.Encrypt(tick))
                Response.Cookies.Add(cook)
                If Util.CurrentUser.IsClientOrHeadOfficeAccount Then
                    ' Client accounts go to the first page for which they hold a right above 1.
                    If AyaBizUtils.Right(A.M.A(30013)) > 1 Then
                        Response.Redirect(A.M.A(36553))
                    ElseIf AyaBizUtils.Right(A.M.A(22861)) > 1 Then
                        Response.Redirect(A.M.A(36618))
                    Else
                        Response.Redirect(A.M.A(36661))
                    End If
                Else
                    'Clear cached settings for this user
                    Dim o As Object = Cache.Remove(Util.CurrentUserID.ToString & A.M.A(559))
                    o = Cache.Remove(A.M.A(36682) & Util.CurrentUserID.ToString)
                    Response.Redirect(A.M.A(36713))
                End If
            End If

        Else
            Me.lit.Text = A.M.A(36738)
        End If


    End Sub


End Class
