/*
 * Runs application-wide request hooks. Just before headers go out, one hook may swap the response
 * content type. When session state is acquired, the other restores the principal that the login
 * page stored in session, or signs the user out when that entry is gone.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Security.Principal;
using System.Threading;
using Counting;

namespace GarroNexMBI {
public class Global : System.Web.HttpApplication {

  public Global()
  {
  }

  protected void Application_Start(object sender, EventArgs e)
  {
  }

  protected void Application_End(object sender, EventArgs e)
  {
  }

  protected void Application_PreSendRequestHeaders(object o, EventArgs e)
  {
    if (Request.AcceptTypes == null) return;
    // Acts only when the URL ends with a given suffix, the response has a given content type and
    // the client accepts the replacement type. In that case the replacement type is sent along
    // with an extra header.
    if (!Request.Url.OriginalString.EndsWith(StringTable.GetString(1912))) return;
    if (Response.ContentType != StringTable.GetString(1923)) return;
    if (Array.IndexOf<string>(Request.AcceptTypes, StringTable.GetString(1942)) < 0) return;
    Response.ContentType = StringTable.GetString(1942);
    Response.AddHeader(StringTable.GetString(1985), StringTable.GetString(1994));
  }

  protected void Application_AcquireRequestState(object sender, EventArgs e)
  {
    if (HttpContext.Current.Session == null) return;

    //Restore the principal stored at login
    if (HttpContext.Current.Session[StringTable.GetString(1346)] != null)
    {
      Thread.CurrentPrincipal = (IPrincipal)HttpContext.Current.Session[StringTable.GetString(1346)];
      HttpContext.Current.User = (IPrincipal)HttpContext.Current.Session[StringTable.GetString(1346)];
      return;
    }

    //Authenticated but the session is gone, so sign out
    if (Thread.CurrentPrincipal.Identity.IsAuthenticated)
    {
      FormsAuthentication.SignOut();
      // Server.Transfer ends this request, so no later pipeline code runs for it.
      Server.Transfer(StringTable.GetString(2007));
    }
  }
}
}
