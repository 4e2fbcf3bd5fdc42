/*
 * Login page. Page_Load initialises the business layer and shows registration info, and it hides
 * the login button when that fails. btnlogin_Click checks the plugin subscription against this
 * build's timestamp, signs the user in and stores the principal in session, where Global.asax
 * restores it on each later request.
 */
using System;
using System.Data;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Web.Security;
using System.Security;
using System.Security.Principal;
using System.Text;
using System.Threading;
using System.Security.Cryptography;
using GARRATO.GarroNex.BLL;
using Counting;


namespace GarroNexMBI {
public class _default : System.Web.UI.Page
{
  protected System.Web.UI.WebControls.Literal lit;
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected System.Web.UI.WebControls.TextBox edUserName;
        protected System.Web.UI.WebControls.TextBox edPassword;
        protected System.Web.UI.WebControls.Button btnlogin;
        protected System.Web.UI.WebControls.Literal litnfo;

  public _default()
  {
  }
    

  protected void Page_Load(object sender, System.EventArgs e)
  {
    try
    {

                // Any failure here or while building the text below jumps to the catch, which
                // hides the login button.
                AyaBizUtils.Initialize();

                StringBuilder sabuild=new StringBuilder();
                sabuild.Append(StringTable.GetString(47));
                sabuild.Append(StringTable.GetString(104) + HttpUtility.HtmlEncode(AyaBizUtils.REGTO));
                sabuild.Append(StringTable.GetString(131));
                sabuild.Append(StringTable.GetString(142));
                sabuild.Append(StringTable.GetString(131));
                sabuild.Append(StringTable.GetString(241));
                sabuild.Append(StringTable.GetString(373));
                litnfo.Text =sabuild.ToString();
                btnlogin.Visible = true;
    }
    catch (Exception ex)
    {
      // Unwraps to the innermost exception so that the message test checks the root cause.
      while(ex.InnerException!=null){ex=ex.InnerException;}
      // One known message text gets a fixed notice. Any other message is webified and shown
      // between fixed texts.
      if (ex.Message.Contains(StringTable.GetString(400)))
            {
                lit.Text = StringTable.GetString(415);
                btnlogin.Visible = false;
            }
            else
            {
                lit.Text = StringTable.GetString(631)+ util.StringWebify(ex.Message) + StringTable.GetString(1045);
                btnlogin.Visible = false;
            }
    }
  }

  



  protected void btnlogin_Click(object sender, System.EventArgs e)
  {
        // The status is compared against fixed table values. One value allows login, a second
        // shows the build and subscription dates, and any other value gets a generic message.
        string status=AyaBizUtils.PluginSubscriptionStatus(StringTable.GetString(1098),Timestamp.BuildAt);
    if (status ==StringTable.GetString(1161)) {
            //ensure user name and password valid
                string username = edUserName.Text;
                string password = edPassword.Text;
                // One fixed user name and password pair is refused with a message before any login
                // is tried.
                if (username == StringTable.GetString(1166) && password == StringTable.GetString(1181))
                {
                    lit.Text = StringTable.GetString(1196);
                    return;
                }
                
        	//Terminate existing session
            	Session.Clear();
                //login now
                AyaBizUtils.Login(username, password);
                // Only authenticated users who are neither client nor head-office accounts and who
                // are scheduleable get in. For anyone else no message is set, and the page simply
                // renders again.
                if (System.Threading.Thread.CurrentPrincipal.Identity.IsAuthenticated && !util.CurrentUser.IsClientOrHeadOfficeAccount && util.CurrentUser.IsScheduleable) {

                    // Store the thread principal for later use.
                    Session[StringTable.GetString(1346)] = System.Threading.Thread.CurrentPrincipal;

                    // Since the thread principal cannot be persisted across requests,
                    // set the HttpContext.Current.User property to the thread principal.
                    System.Web.HttpContext.Current.User = (IPrincipal)Session[StringTable.GetString(1346)];

                    // Set Forms Authentication cookie.
                    System.Web.Security.FormsAuthentication.SetAuthCookie(username, false);
                    // The auth cookie lasts only for the browser session because SetAuthCookie is
                    // passed false.
                    Response.Redirect(StringTable.GetString(1381));
                }
            }
            else
            {
                if (status == StringTable.GetString(1408)) {
                    lit.Text = string.Concat(new string[] {StringTable.GetString(1429),Timestamp.BuildAt.ToString(),StringTable.GetString(1530),AyaBizUtils.PluginSubscriptionDate(StringTable.GetString(1098)).ToString(),StringTable.GetString(1627)});
                }
                else
                {
                    lit.Text = StringTable.GetString(1821);
            }
    }
  }
}
}
