Option Strict On
Option Explicit On


Partial Public Class ServiceBankEdit

    '''<summary>
    '''rsm control.
    '''</summary>
    Protected rsm As Global.Telerik.Web.UI.RadScriptManager

    '''<summary>
    '''rfd control.
    '''</summary>
    Protected rfd As Global.Telerik.Web.UI.RadFormDecorator

    '''<summary>
    '''ram control.
    '''</summary>
    Protected ram As Global.Telerik.Web.UI.RadAjaxManager

    '''<summary>
    '''ajload control.
    '''</summary>
    Protected ajload As Global.Telerik.Web.UI.RadAjaxLoadingPanel

    '''<summary>
    '''print control.
    '''</summary>
    Protected print As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''mnuRefresh control.
    '''</summary>
    Protected mnuRefresh As Global.Telerik.Web.UI.RadMenuItem

    '''<summary>
    '''mnu control.
    '''</summary>
    Protected mnu As Global.Telerik.Web.UI.RadMenu

    '''<summary>
    '''Grid control.
    '''</summary>
    Protected Grid As Global.Telerik.Web.UI.RadGrid

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
