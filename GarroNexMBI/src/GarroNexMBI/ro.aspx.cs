using System;
using System.Data;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using GARRATO.GarroNex.BLL;
using Counting;

namespace GarroNexMBI {
/// <summary>
/// Global GarroNex shell object, given ID need to determine proper ro function
/// </summary>
public class RoPage : System.Web.UI.Page {
  protected System.Web.UI.WebControls.Literal lit;

  public RoPage(): base()
  {
  }

  protected void Page_Load(object sender, System.EventArgs e) {
    //get any returnto value if it exists and cache it for this session
    string s = util.GetReturnToUrlFromRequest(Request);
    if (!s.Contains(StringTable.GetString(3283)))
    {
      Session[StringTable.GetString(3304)]=s;
    }

    //clear any and all session memo data in case we're coming here from memoedit or memoto
    Session.Remove(StringTable.GetString(2263));
    Session.Remove(StringTable.GetString(2337));

    //Get html from request
    string sOut=StringTable.GetString(3311);
    string sTitle=StringTable.GetString(3311);
    util.GetRoPageFromRequest(Session,Request,ref sOut,ref sTitle);
    lit.Text=sOut;
    this.Title=sTitle;
  }

}
}
