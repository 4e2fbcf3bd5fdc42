Imports System.Web.UI

Partial Public Class BaseThemePage
    Inherits Page


    'Set user locale here to mirror to thread, so when appropriate, things reference the thread locale and not the web config setting
    Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
        'Fix currency symbol for user
        Util.SetUserLocale()
        ' The locale is set before the base PreInit, so every later page stage formats with the
        ' user's culture.
        MyBase.OnPreInit(e)

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)

        'Debug mode?
        Dim lValue As String = Configuration.ConfigurationManager.AppSettings(A.M.A(23))
        ' An absent or blank setting skips this; the configured value is lowercased before
        ' comparing.
        If (Not String.IsNullOrWhiteSpace(lValue) AndAlso lValue.ToLower = A.M.A(72)) Then

            'Don't cache requests
            Dim c As New Web.UI.HtmlControls.HtmlMeta()
            c.HttpEquiv = A.M.A(81)
            c.Content = A.M.A(112)
            Me.Header.Controls.Add(c)

        End If

        MyBase.OnLoad(e)

        ' Keep-alive is added only on full requests with a session, not on callbacks.
        If Not IsAjaxCallback AndAlso Not Context.Session Is Nothing Then
            Util.SessionAddKeepAlive(Me.Page)
        End If


        'Automagically put the Page id tag in header
        Dim l As New Web.UI.WebControls.Literal
        l.Text = A.M.A(121)
        l.ID = A.M.A(234)
        ' Added only when the header does not already hold a control with this ID, so it never
        ' appears twice.
        Dim lf As Control = Me.Page.Header.FindControl(l.ID)
        If lf Is Nothing Then
            Me.Page.Header.Controls.Add(l)
        End If

        'Put any custom Includes here (list in database should contain things that aren't on every page
        Util.PageAddCustomContent(Me.Page)

    End Sub
    Protected Sub CloseMe()
        'This works with the BaseThemePage selector script to close the selector window
        Response.Write(A.M.A(241))
    End Sub

    Dim _AjaxCallback As Boolean
    Dim _IsCallBack As Boolean
    ''' <summary>
    ''' Page.IsCallback is read once and cached; _AjaxCallback marks that the cache has been filled.
    ''' </summary>
    Public ReadOnly Property IsAjaxCallback As Boolean
        Get
            If _AjaxCallback Then Return _IsCallBack
            _IsCallBack = Page.IsCallback
            _AjaxCallback = True
            Return _IsCallBack
        End Get
    End Property

End Class
