<%@ Page Language="C#" %>
<%-- Test page (only in the tests' copy of the app): signs in behind the login page's licence check
     (no subscription), as default.aspx's login handler does once the check passes: business-layer
     login, the handler's rule (authenticated, no client or head office account; not its schedulable
     part, which the licence refuses: it allows no active schedulable user, see MbiKit), the
     principal in the session under the handler's own (hidden) key, forms ticket. --%>
<script runat="server">
void Page_Load(object sender, EventArgs e)
{
    Session.Clear();
    GARRATO.GarroNex.BLL.AyaBizUtils.Login(Request.QueryString["u"], Request.QueryString["p"]);
    if (!System.Threading.Thread.CurrentPrincipal.Identity.IsAuthenticated || GarroNexMBI.util.CurrentUser.IsClientOrHeadOfficeAccount)
    { Response.Write("refused"); return; }
    object key = typeof(GarroNexMBI.util).Assembly.GetType("Counting.StringTable").GetMethod("GetString",
        System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.NonPublic).Invoke(null, new object[] { 1346 });
    Session[(string)key] = System.Threading.Thread.CurrentPrincipal;
    FormsAuthentication.SetAuthCookie(Request.QueryString["u"], false);
    Response.Write("signed in");
}
</script>
