Partial Public Class nav

    '''<summary>
    '''rsm control.
    '''</summary>
    Protected rsm As Global.Telerik.Web.UI.RadScriptManager

    '''<summary>
    '''NavPanel control.
    '''</summary>
    Protected NavPanel As Global.Telerik.Web.UI.RadPanelBar

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
