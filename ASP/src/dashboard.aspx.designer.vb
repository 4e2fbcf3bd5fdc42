Option Strict On
Option Explicit On


Partial Public Class dashboard

    '''<summary>
    '''rsm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected rsm As Global.Telerik.Web.UI.RadScriptManager

    '''<summary>
    '''rfd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected rfd As Global.Telerik.Web.UI.RadFormDecorator

    '''<summary>
    '''btnNewWo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnNewWo As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''divNewWoButton control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected divNewWoButton As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnNewClient control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnNewClient As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''divNewClientButton control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected divNewClientButton As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnRefresh control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnRefresh As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''divRefresh control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected divRefresh As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''divControls control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected divControls As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''litMy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected litMy As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''pnlMy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected pnlMy As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''litCompany control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected litCompany As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''pnlCompany control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected pnlCompany As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
