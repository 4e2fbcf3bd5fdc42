using System;
using System.Data;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using GARRATO.GarroNex.BLL;
using System.Text;
using Counting;


namespace GarroNexMBI {
public class cmd : System.Web.UI.Page {

  public cmd(): base()
  {
  }

  protected void Page_Load(object sender, System.EventArgs e) {
    //Parse command and id from request
    string cmd=util.GetCMDFromRequest(Request);
    Guid id=util.GetIDFromRequest(Request);
    string s;
    s = cmd;
    if (s ==StringTable.GetString(1)) {
      //Add a labor entry for the current user
      Workorder wo = Workorder.GetWorkorderByRelative(RootObjectTypes.WorkorderItem,id);
      WorkorderItemLabor wol = wo.WorkorderItems[id].Labors.Add(wo.WorkorderItems[id]);
      wol.UserID=util.CurrentUserID; 
      wo = wo.Save() as Workorder;
      Response.Redirect(StringTable.GetString(18) + wol.ID.ToString() );
      return;
    } 
  
    //Reaching this point means bad command
    util.Redirect(Session,Response,"");
  }

}
}
