<%@ Page Language="C#" %>
<%-- Test page (only in the tests' copy of the app): signs in behind the login page's licence check,
     as its login handler does once the check passes: business-layer login, principal in the session
     under the key Global.asax restores it from, forms ticket. --%>
<script runat="server">
void Page_Load(object sender, EventArgs e)
{
    Session.Clear();
    GARRATO.GarroNex.BLL.AyaBizUtils.Login(Request.QueryString["u"], Request.QueryString["p"]);
    System.Security.Principal.IPrincipal p = System.Threading.Thread.CurrentPrincipal;
    if (!p.Identity.IsAuthenticated) { Response.Write("refused"); return; }
    Session["[22800]"] = p;
    FormsAuthentication.SetAuthCookie(GARRATO.GarroNex.BLL.User.CurrentThreadUserID.ToString(), false);
    Response.Write("signed in");
}
</script>
