/*
 * Turns a scheduled-user entry, named by the request's "id" value, into a labor record on its work
 * order, then sends the browser to that labor's page. The id is used twice: once to read the
 * scheduled entry's work order item, and once to load the owning work order. Labor creation and
 * the save must both finish before the redirect.
 */
using System;
using System.Web;
using GARRATO.GarroNex.BLL;
using CSLA;

namespace GarroNexMBI
{
    public class sched2labor : System.Web.UI.Page
    {
        #region events
        protected void Page_Load(object sender, EventArgs e)
        {
            Guid item;
            item = util.GetIDFromRequest(Request);
            GARRATO.GarroNex.BLL.WorkorderServiceScheduledUserList.WorkorderServiceScheduledUserListInfo obj;
            try
            {
                // Any failure here becomes the same "nf" exception, including an empty result
                // where index 0 is out of range and a missing id parsed as Guid.Empty.
                obj = GARRATO.GarroNex.BLL.WorkorderServiceScheduledUserList.GetListForSingleItem(item)[0];
            }
            catch
            {
                throw new System.ApplicationException("nf");
            }
            Workorder wo;
            wo = Workorder.GetWorkorderByRelative(RootObjectTypes.WorkorderItemScheduledUser, util.GetIDFromRequest(Request));
            Guid labor;
            // An empty id back from the work order means no labor was made, so the work order is
            // not saved.
            labor = wo.CreateLaborFromScheduledUser(obj.LT_WorkorderItem_Label_ID, item);
            if (labor == System.Guid.Empty)
                throw new System.ApplicationException("Unable to create labor");
            wo.Save();

            // The labor id goes under a query parameter whose name comes from a string-table
            // entry.
            Response.Redirect("labor.aspx?" + Counting.StringTable.GetString(2032) + "=" + labor.ToString());
            return;
        }
        #endregion
    }
}
