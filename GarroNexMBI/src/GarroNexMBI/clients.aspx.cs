/*
 * Code-behind for a page whose only server member is its form and whose load handler is empty, so
 * it adds no behaviour of its own.
 */
using System;
using System.Security.Principal;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Security;
using GARRATO.GarroNex.BLL;

namespace GarroNexMBI
{
  public class clients : System.Web.UI.Page {
    protected System.Web.UI.HtmlControls.HtmlForm form1;

    public clients(): base()
    {
    }

    protected void Page_Load(object sender, System.EventArgs e)
    {
    }

}

}
