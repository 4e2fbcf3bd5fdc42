/*
 * Shows a signature capture page whose title, header and footer come from global settings, and
 * stores a submitted signature on a workorder's service record. The labels are filled only on the
 * first request. OK reads the captured signature from the posted form, saves it to the workorder
 * named by the id query string when it holds a signature, then redirects. Cancel redirects without
 * saving.
 */
using System;
using System.Web;
using GARRATO.GarroNex.BLL;

namespace GarroNexMBI
{
    public class sign : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlHead Head1;
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected System.Web.UI.HtmlControls.HtmlGenericControl sigdiv;
        protected System.Web.UI.WebControls.Label lblSignTitle;
        protected System.Web.UI.WebControls.Label lblSignHeader;
        protected System.Web.UI.WebControls.Button btnCancel;
        protected System.Web.UI.WebControls.Button btnOK;
        protected System.Web.UI.WebControls.Label lblSignFooter;

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!Page.IsPostBack)
            {
                sigdiv.Visible = true;
                lblSignTitle.Text = util.GlobalSettings.SignatureTitle;
                lblSignHeader.Text = util.GlobalSettings.SignatureHeader;
                lblSignFooter.Text = util.GlobalSettings.SignatureFooter;
            }

        }
        protected void btnCancel_Click(object sender, EventArgs e)
        {
            util.Redirect(Session, Response, "");
        }

        protected void btnOK_Click(object sender, EventArgs e)
        {
            //Receive and store the signature
            object o = Page.Request[SignatureCapture.SigWebSignature];
            // A blank or absent post skips saving but still redirects.
            if (o != null && !String.IsNullOrWhiteSpace(o.ToString()))
            {

                AySignature sig = new AySignature(o.ToString());
                // The raw posted string is what gets stored, but only after AySignature parsing
                // reports that it holds a signature.
                if (sig.HasSignature)
                {
                    // The id query value must be a GUID; new Guid throws when it is missing or
                    // malformed.
                    Workorder wo = Workorder.GetItem(new Guid(Request.QueryString["id"]));
                    wo.WorkorderService.SetSignature = o.ToString();
                    wo.Save();
                }
            }
            util.Redirect(Session, Response, "");
        }
    }
}
