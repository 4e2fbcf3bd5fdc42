/*
 * Lets the user tick recipients for the memo being composed, working on the recipients DataTable
 * that memoedit keeps in Session; if that table is missing, the page throws. Rows are rendered
 * with their position as the value. On OK, the posted positions set the selection flags before the
 * user returns to the compose page.
 */
using System;
using System.Web;
using System.Data;
using System.Text;
using System.Web.UI.WebControls;
using GARRATO.GarroNex.BLL;
using Counting;

namespace GarroNexMBI {
public class memoto : System.Web.UI.Page {
  public DataTable RecipientTable;
  protected System.Web.UI.HtmlControls.HtmlForm form1;
  protected System.Web.UI.WebControls.Literal lit;
  protected System.Web.UI.WebControls.Button btnOK;
  protected System.Web.UI.WebControls.Button btnCancel;

  protected DataTable Recipients
  {
    get {
      if (RecipientTable!=null) {return RecipientTable; }
      //It lives in a session var
      RecipientTable = (DataTable)Session[StringTable.GetString(2337)];
      if (RecipientTable == null)
      {
        throw new ApplicationException(StringTable.GetString(2935));
      }
      return RecipientTable;
    }
  }

  protected void Page_Load(object sender, System.EventArgs e)
  {
    //Create the markup for the output of the recipients list page
    DisplayRecords();
  }

  private void DisplayRecords()
  {
    StringBuilder sb = new StringBuilder();
    Int32 i=0;
    sb.Append(StringTable.GetString(3046));
    foreach (DataRow rowRecord in Recipients.Rows)
{
      // The counter i follows Rows order, so each posted value is the row index that
      // CollectSelections uses.
      sb.Append(StringTable.GetString(3129)); sb.Append(i.ToString()); sb.Append(StringTable.GetString(3160)); if((bool) rowRecord[StringTable.GetString(2787)]){sb.Append(StringTable.GetString(3163));} sb.Append(StringTable.GetString(3204)); sb.Append(HttpUtility.HtmlEncode(rowRecord[StringTable.GetString(2691)].ToString()));sb.Append(StringTable.GetString(3207));
      i++;
      }
    sb.Append(StringTable.GetString(3226));
    lit.Text= sb.ToString();
  }


  /// <summary>
  /// All flags are cleared first, so unticked rows end up unselected. Entries that don't parse or
  /// fall outside the row range are skipped: with four rows, "0,2,x,9" selects rows 0 and 2.
  /// </summary>
  private void CollectSelections()
  {
    //Clear out all true bools first then evaluate the ids
    foreach (DataRow r in Recipients.Rows)
    {
      r[StringTable.GetString(2787)]=false;
    }
    //Grab the id's of the selections which are comma delimited
    string myselections=Request.Form.Get(StringTable.GetString(3245));
    if (util.IsEmpty(myselections))return;
    string[] astr=myselections.Split(',');
    Int32 idx=0;
    foreach (string si in astr)
    {
      if (!Int32.TryParse(si, out idx)) continue;
      if (idx < 0 || idx >= Recipients.Rows.Count) continue;
      Recipients.Rows[idx][StringTable.GetString(2787)]=true;
    }
  }


  protected void btnOK_Click(object sender, System.EventArgs e)
  {
    CollectSelections();
    Response.Redirect(StringTable.GetString(3256));
  }

  protected void btnCancel_Click(object sender, System.EventArgs e)
  {
    // Cancel leaves the flags as they were.
    Response.Redirect(StringTable.GetString(3256));
  }
}
}
