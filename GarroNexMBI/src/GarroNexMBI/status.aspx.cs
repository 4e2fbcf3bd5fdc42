/*
 * Lets the user change one workorder item's status from a drop-down and save it. The item ID comes
 * from the request or, on a postback without one, from lblid, which the first load filled. A
 * postback applies the posted status, saves the workorder if it changed, and redirects to the last
 * monitor page when one is recorded in session. Otherwise, and on first load, the drop-down is
 * rebuilt from the status pick list.
 */
using System;
using System.Web;
using GARRATO.GarroNex.BLL;

namespace GarroNexMBI
{
    public class status : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected System.Web.UI.WebControls.DropDownList stat;
        protected System.Web.UI.WebControls.Label lblid;
        protected System.Web.UI.WebControls.Button btn;

        protected void Page_Load(object sender, EventArgs e)
        {
            Guid id = util.GetIDFromRequest(Request);
            // lblid carries the ID across postbacks; when neither source has it, the page throws.
            if (id == System.Guid.Empty)
            {
                //OK we will use lblid to grab the correct Id after a save
                if (String.IsNullOrEmpty(lblid.Text))
                    throw new System.ApplicationException("Unexpected condition#=0100293240");
                id = new Guid(lblid.Text);
            }
            else
                lblid.Text = id.ToString();

            Workorder wo = null;
            WorkorderItem woi = null;

            // The workorder is found through the item's ID, and the item is then taken from its
            // collection by that same ID.
            wo = Workorder.GetWorkorderByRelativeNoMRU(RootObjectTypes.WorkorderItem, id);
            woi = wo.WorkorderItems[id];

            // An empty posted value leaves the status unchanged. Save returns the stored
            // workorder, which replaces the local reference.
            if (IsPostBack)
            {
                //SAVE DATA PASSED INTO THE PAGE (no validation needed it's a combo with known options)
                if (!util.IsEmpty(Request.Form["stat"]))
                    woi.WorkorderStatusID = new Guid(Request.Form["stat"]);

                //SAVE CHANGES if any
                if (wo.IsDirty)
                    wo = (Workorder)wo.Save();

                //IF came from wheres
                if (!util.IsEmpty(Session[SessionKeys.LastMonitorPage]))
                {
                    // With no recorded page, execution falls through, the list is rebuilt below,
                    // and the same page is shown again.
                    Response.Redirect(Session[SessionKeys.LastMonitorPage].ToString());
                    return;
                }
            }

            WorkorderStatusPickList statuses = WorkorderStatusPickList.GetList();
            stat.Items.Clear();
            foreach (WorkorderStatusPickList.WorkorderStatusPickListInfo wp in statuses)
            {
                // Inactive statuses are left out unless one is the item's current status, so a
                // current but inactive status still appears selected.
                if (!wp.Active && wp.ID != woi.WorkorderStatusID)
                    continue;

                System.Web.UI.WebControls.ListItem item = new System.Web.UI.WebControls.ListItem(wp.Name, wp.ID.ToString());
                if (wp.ID == woi.WorkorderStatusID)
                    item.Selected = true;
                stat.Items.Add(item);
            }

            btn.Text = util.LocaleText("Save");
            return;
        }
    }
}
