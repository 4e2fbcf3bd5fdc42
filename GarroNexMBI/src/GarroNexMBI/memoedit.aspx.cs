/*
 * Composes a memo and sends a copy to each chosen recipient. The draft Memo and a recipients
 * DataTable are kept in Session so they survive the round trip to the memoto page, which sets the
 * selection flags on that table. Page_Load copies the typed subject and message into the draft
 * before button events run, and Page_LoadComplete redraws the form after them. OK and Cancel
 * remove both session entries so the next memo starts fresh.
 */
using System;
using System.Web;
using System.Data;
using System.Text;
using System.Collections.Generic;
using System.Web.UI.WebControls;
using GARRATO.GarroNex.BLL;
using Counting;

namespace GarroNexMBI {
public class memoedit : System.Web.UI.Page {
  public Memo mMemo;
  private System.Data.DataTable d;
  protected System.Web.UI.HtmlControls.HtmlForm form1;
  protected System.Web.UI.WebControls.Label lblRequired;
  protected System.Web.UI.WebControls.Button btnto;

  /// <summary>
  /// Looks first in the field, then in Session, then at the query string id. The special new-object
  /// id starts a blank memo, and any other id is fetched and turned into a reply. A missing id
  /// throws, and a new result is stored in Session.
  /// </summary>
  protected Memo CurrentMemo
  {
    get {
      if(mMemo!=null){ return mMemo; }
     
    //in session?
    if (Session[StringTable.GetString(2263)]!=null){
     mMemo = (Memo)Session[StringTable.GetString(2263)];
      return mMemo;
     }

      string id = Request.QueryString[ StringTable.GetString(2032)];
      if (util.IsEmpty(id))
      {
        throw new ApplicationException(StringTable.GetString(2272));
      }
      Guid gid = new Guid(id);
      if (gid == AyaBizUtils.NewObjectGuid) {
        //Request a brand new record and return it
        mMemo=Memo.NewItem();
        Session[StringTable.GetString(2263)]=mMemo;
        return mMemo;
      }
      else
      {
        //Load the existing memo and prepare a reply
        MemoFetcher mf=MemoFetcher.GetItem(gid, util.CurrentUser.DefaultLanguage);
       mMemo=mf.ReplyForward(false);
       Session[StringTable.GetString(2263)]=mMemo;
       return mMemo;
      }
    }
  }
  protected System.Web.UI.WebControls.Label lblRecipients;
  protected System.Web.UI.WebControls.Label lblsubject;
  protected System.Web.UI.WebControls.TextBox edSubject;
  protected System.Web.UI.WebControls.Label Label1;
  protected System.Web.UI.WebControls.TextBox edMessage;
  protected System.Web.UI.WebControls.Button btnOK;
  protected System.Web.UI.WebControls.Button btnCancel;

  /// <summary>
  /// Built on first use and then reused from Session, so selections made on memoto persist until OK
  /// or Cancel removes the entry.
  /// </summary>
  protected System.Data.DataTable Recipients
  {
    get {
      if(d!=null) return d;
      //in session?
      if (Session[StringTable.GetString(2337)]!=null){
        d = (DataTable)Session[StringTable.GetString(2337)];
        return d;
      }
      //Reaching here means lets construct one
      createRecipientsTable();
      //Cache in session
      Session.Add(StringTable.GetString(2337),d);
      return d;
    }
  }

  private void createRecipientsTable()
  {
    // Each row holds one internal staff user's name, localised user type, subcontractor flag, id
    // and a selected flag.
    d = new DataTable(StringTable.GetString(2350));
    //Users translated to a string
    Dictionary<UserTypes, string> dictUserTypes = new Dictionary<UserTypes, string>();
    dictUserTypes.Add(UserTypes.Utility, util.LocaleText(StringTable.GetString(2371)));
    dictUserTypes.Add(UserTypes.Client, util.LocaleText(StringTable.GetString(2430)));
    dictUserTypes.Add(UserTypes.NonSchedulable, util.LocaleText(StringTable.GetString(2485)));
    dictUserTypes.Add(UserTypes.HeadOffice, util.LocaleText(StringTable.GetString(2546)));
    dictUserTypes.Add(UserTypes.Administrator, util.LocaleText(StringTable.GetString(2591)));
    dictUserTypes.Add(UserTypes.Schedulable, util.LocaleText(StringTable.GetString(2644)));
    //Create the columns
    DataColumn entry = d.Columns.Add(StringTable.GetString(2691), typeof(string));
    d.Columns.Add(StringTable.GetString(2710), typeof(string));
    DataColumn subContractor = d.Columns.Add(StringTable.GetString(2737), typeof(bool));
    DataColumn rowID = d.Columns.Add(StringTable.GetString(2764), typeof(Guid));
    d.Columns.Add(StringTable.GetString(2787), typeof(bool));

    //Load the row data from a userpicklist, exclude non-internal users
    UserPickList upl = UserPickList.GetInternalStaffOnlyList(false);
    foreach (UserPickList.UserPickListInfo upli in upl) {
        //create each row
        DataRow row = d.NewRow();
      row[StringTable.GetString(2691)] = upli.Name;
      // A user type outside these six would make this indexer throw KeyNotFoundException.
      row[StringTable.GetString(2710)] = dictUserTypes[upli.Type];
      row[StringTable.GetString(2737)] = upli.SubContractor;
      row[StringTable.GetString(2764)] = upli.ID;
      // The row matching the draft's ToID starts selected, and every other row starts cleared.
      if (CurrentMemo.ToID == upli.ID)
      {
        row[StringTable.GetString(2787)] = true;
        
      }
      else
      {
        row[StringTable.GetString(2787)] = false;
      }
    d.Rows.Add(row);
    }
  }


  protected void Page_Load(object sender, System.EventArgs e)
  {
    if (IsPostBack) {
      // Runs before the click handlers, so the btnto redirect keeps whatever subject and message
      // were typed.
      CollectRecordDetails();
    }
  }

  protected void Page_LoadComplete(object sender, System.EventArgs e)
  {
    util.Localize(this.Page);
    // Runs after the click handlers, so the recipient list shown reflects the latest selections.
    DisplayRecordDetails();
    //Set the title
    this.Page.Title = StringTable.GetString(2804)+util.LocaleText(StringTable.GetString(2807));
    //Button text
    this.btnto.Text=util.LocaleText(StringTable.GetString(2820));
  }

  /// <summary>
  /// Lists the selected names HTML-encoded, each followed by a separator. The required label is
  /// shown when nothing is selected.
  /// </summary>
  private void FillRecipientsField()
  {
    bool someselected = false;
    lblRequired.Visible = false;
    lblRecipients.Text = "";
    StringBuilder sb = new StringBuilder();
    foreach (DataRow row in Recipients.Rows)
    {
      if ((bool)row[StringTable.GetString(2787)]) {someselected = true; sb.Append(HttpUtility.HtmlEncode(Convert.ToString(row[StringTable.GetString(2691)])) + StringTable.GetString(2851));}
    }

    lblRecipients.Text = sb.ToString();
    if(!someselected)lblRequired.Visible = true;
  }

  private void DisplayRecordDetails()
  {
    this.edSubject.Text = CurrentMemo.Subject;
    this.edMessage.Text = CurrentMemo.Message;
    FillRecipientsField();
  }



  private void CollectRecordDetails()
  {
    CurrentMemo.Subject = edSubject.Text;
    CurrentMemo.Message = edMessage.Text;
  }

  protected void btnOK_Click(object sender, System.EventArgs e)
  {
    //Check for at least one recipient
    bool someselected = false;
    foreach (DataRow row in Recipients.Rows)
    {
      if ((bool)row[StringTable.GetString(2787)])
      {
        someselected = true;
        break;
      }
    }
    // With no recipient nothing is sent, and LoadComplete then shows the required label.
    if(!someselected)return;

    //Collect all the recipients and save this message to each one
    string txtSubject=edSubject.Text;
    // An empty subject is replaced by a fixed default text.
    if (string.IsNullOrEmpty(txtSubject))txtSubject=StringTable.GetString(2856) ;
    // Each selected row gets its own new Memo with the same subject and message, and the draft in
    // Session is never saved itself. Three selected users mean three saved memos.
    foreach (DataRow row in Recipients.Rows)
    {
      if ((bool)row[StringTable.GetString(2787)])
        {
          Memo m = Memo.NewItem();
        m.ToID = (Guid)row[StringTable.GetString(2764)];
        m.Subject = txtSubject;
        m.Message = edMessage.Text;
        m.Save();
        }
    }

    Session.Remove(StringTable.GetString(2263));
    Session.Remove(StringTable.GetString(2337));
    util.Redirect(Session,Response,StringTable.GetString(2877));
  }


  protected void btnCancel_Click(object sender, System.EventArgs e)
  {
    Session.Remove(StringTable.GetString(2263));
    Session.Remove(StringTable.GetString(2337));
    util.Redirect(Session,Response,StringTable.GetString(2877));
  }


  protected void btnto_Click(object sender, System.EventArgs e)
  {
    Response.Redirect(StringTable.GetString(2912));
  }
}
}
