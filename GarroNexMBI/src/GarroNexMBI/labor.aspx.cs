/*
 * Edits one labor entry of a work order, chosen by the id in the query string. CurrentLabor loads
 * the whole work order on first use and caches both objects in fields for the rest of the request,
 * and CurrentWorkorder triggers that load. The form is filled only on the first GET, made
 * read-only unless editing is allowed, and saved on OK.
 */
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
public class labor : System.Web.UI.Page {
  public WorkorderItemLabor mLabor;
  public Workorder mWorkorder;
  protected HtmlForm form1;
  protected Label LabelStart;
  protected TextBox edstart;
  protected Label LabelStop;
  protected TextBox edstop;
  protected Label LabelQuantity;
  protected TextBox edquant;
  protected Label LabelNoCharge;
  protected TextBox ednc;
  protected Label LabelRate;
  protected DropDownList cbrate;
  protected Label LabelTax;
  protected DropDownList cbtax;
  protected Label LabelDetails;
  protected TextBox eddetails;
  protected Button bok;
  protected Button bcancel;

  protected WorkorderItemLabor CurrentLabor
  {
    get { 
      if (mLabor!=null) return mLabor;
      string id=Request.QueryString[StringTable.GetString(2032) ];
      if (util.IsEmpty(id))
      {
      throw new ApplicationException(StringTable.GetString(2037));
 }
      // A malformed id makes the Guid constructor throw a FormatException, which is not caught
      // here.
      Guid gid = new Guid(id);
      //Load and get the current record out of request
      mWorkorder = Workorder.GetWorkorderByRelative(RootObjectTypes.WorkorderItemLabor, gid);
      // The labor is found in two steps. The work order resolves which item holds this labor id,
      // and then the labor is looked up in that item's Labors by the id as a string.
      mLabor =  mWorkorder.WorkorderItems[mWorkorder.GetWorkorderItemIDFromDescendant(RootObjectTypes.WorkorderItemLabor,gid)].Labors[gid.ToString()];
      return mLabor;
    }
  }
  protected Workorder CurrentWorkorder
  {
    get {
      // The ToString result is unused; reading CurrentLabor is what loads mWorkorder.
      if(mWorkorder==null){string s=CurrentLabor.ToString(); } //if not loaded it loads workorder
      return mWorkorder;
    }
  }

  protected void Page_Load(object sender, System.EventArgs e)
  {
    //Get Record
    if (!IsPostBack) {
      //Localize labels etc
      util.Localize(this);
      DisplayRecord();
    }
    // The empty branch leaves editing on. That happens only when the work order and its item are
    // editable and the user's right level is at least 3. Otherwise all controls go read-only, and
    // Cancel is re-enabled so the user can leave.
    if(CurrentWorkorder.IsEditable && CurrentWorkorder.IsWorkorderItemEditable && AyaBizUtils.Right(StringTable.GetString(2086))>=3 ){

    }
    else{
     //make readonly
     util.SetReadOnly(this);
     //Enable only the cancel button
     bcancel.Enabled=true;
    }
  }

  void DisplayRecord() 
  {
    WorkorderItemLabor l = CurrentLabor;
   
    //display
    this.edstart.Text=l.ServiceStartDate.ToString();
    this.edstop.Text=l.ServiceStopDate.ToString();
    this.edquant.Text=l.ServiceRateQuantity.ToString(StringTable.GetString(2137));
    this.ednc.Text=l.NoChargeQuantity.ToString(StringTable.GetString(2137));
    this.eddetails.Text=l.ServiceDetails;
    // The rate choices are limited by the work order's resolved contract and its selected labor
    // rates.
    this.cbrate.DataSource=util.GetDataBiz(StringTable.GetString(2144),l.ServiceRateID,true,CurrentWorkorder.ContractIDResolved(),CurrentWorkorder.ListOfLaborRatesSelected(),true);
    this.cbrate.DataTextField=StringTable.GetString(2171);
    this.cbrate.DataValueField=StringTable.GetString(2186);
    this.cbrate.SelectedValue=l.ServiceRateID.ToString();
    this.cbrate.DataBind();
    this.cbtax.DataSource=util.GetDataBiz(StringTable.GetString(2197),l.TaxRateSaleID,true,Guid.Empty,null,false);
    this.cbtax.DataTextField=StringTable.GetString(2171);
    this.cbtax.DataValueField=StringTable.GetString(2186);
    this.cbtax.SelectedValue=l.TaxRateSaleID.ToString();
    this.cbtax.DataBind();
    this.bok.Text=util.LocaleText(StringTable.GetString(2212));
  }

  void CollectRecord()
  {
    WorkorderItemLabor l = CurrentLabor;
    //Collect
    l.ServiceStartDate = util.ParseDateToDbValue(this.edstart);
    l.ServiceStopDate = util.ParseDateToDbValue(this.edstop);
    l.ServiceRateQuantity = util.ParseDecimal(this.edquant);
    l.NoChargeQuantity = util.ParseDecimal(this.ednc);
    // Rate and tax ids are read from the posted form by field name, not through the drop-down
    // controls.
    l.ServiceRateID= util.ParseGuid(Request.Form[StringTable.GetString(2239)]);
    l.TaxRateSaleID= util.ParseGuid(Request.Form[StringTable.GetString(2252)]);
    l.ServiceDetails=this.eddetails.Text;
  }

  protected void bok_Click(object sender, System.EventArgs e)
  {
    // When the work order is not editable, the changes are dropped and the user is still
    // redirected.
    if(CurrentWorkorder.IsEditable) 
    {
        CollectRecord();
        CurrentWorkorder.Save();
    }
    util.Redirect(Session,Response,StringTable.GetString(1381));
  }
  protected void bcancel_Click(object sender, System.EventArgs e)
  {
    util.Redirect(Session,Response,StringTable.GetString(1381));
  }
}
}
