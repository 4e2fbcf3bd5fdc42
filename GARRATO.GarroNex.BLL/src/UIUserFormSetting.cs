/*
 * Holds one user's saved layout text for a named form, as a child of the UIUserFormSettings
 * collection. The collection loads it through GetItem and saves it through Update, using a
 * transaction that the collection owns. The original user ID and form name, captured at load and
 * after each save, let an UPDATE find the stored row even after either key is edited. LayoutDS
 * turns the stored layout text into a new DataSet on every read.
 */
using System;
using CSLA;
using CSLA.Data;
using System.Data;
using GARRATO.GarroNex.BLL;
using System.IO;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// 			GarroNex user form layout persistence
    /// 		</summary>
    [Serializable()]
public class UIUserFormSetting: BusinessBase
{
	#region instance mebers
	private Guid mUserID;
    private string mFormName;
    private string mLayout;         //WEB UI XML this replaces the fFormName-Layout.
    /// <summary>
    /// These are the key values of the row as last loaded or saved. The UPDATE's WHERE clause uses
    /// them, so renaming the form or reassigning the user rewrites the existing row in place.
    /// </summary>
    private Guid mOriginalUserID;
    private string mOriginalFormName;
	
	#endregion

	#region constructors

    ///<summary>
    /// This objects exists solely as a child of UIUserFormSettings and is
    /// never saved separately.  No need for a publicly available factory
    /// method because only the child collection ever creates
    /// a UIUserFormSetting. Thus this should only ever be created by the
    /// parent during a child load.
    /// </summary>
    private UIUserFormSetting()
    {
        // Marked as a child so CSLA expects it to be saved through the parent collection; a new
        // setting defaults to the current user as its owner.
        MarkAsChild();
        //set ownership
        mUserID = CurrentUserID;
    }
    #endregion
    #region instance properties
        ///<summary>User that owns this form setting; settable so a setting can be assigned to another user.</summary>
        public Guid UserID
        {
            get { return mUserID; }
            set
            {
                if (mUserID != value)
                {
                    mUserID = value;
                    MarkDirty();
                }
            }
        }

        public string FormName
        {
            get { return mFormName; }
            set
            {
                if (mFormName != value)
                {
                    mFormName = value;
                    MarkDirty();
                }
            }
        }

            public string Layout
            {
                get { return mLayout; }
                set
                {
                    if (mLayout != value)
                    {
                        mLayout = value;
                        MarkDirty();
                    }
                }
            }


            public DataSet LayoutDS
            {
                get
                {
                    // Null or empty layout text yields an empty DataSet instead of attempting a
                    // parse.
                    if (string.IsNullOrEmpty(mLayout))
                        return new DataSet();

                    // The text is passed through AyaBizUtils.EscapeXml before parsing. Each read
                    // builds a separate DataSet, so edits made to the returned set do not flow
                    // back into Layout.
                    string sNewXML = AyaBizUtils.EscapeXml(mLayout);
                    StringReader myRead = new StringReader(sNewXML);
                    DataSet dsnew = new DataSet();
                    dsnew.ReadXml(myRead);
                    return dsnew;
                }

            }

	#endregion
		
	#region required overrides
	public override string ToString()
	{return "UIUserFormSetting" + mFormName + mUserID.ToString();}
	public override Boolean Equals(object obj)
	{
		if (obj == null || this.GetType() != obj.GetType() ) 
			return false;
		UIUserFormSetting AnObject = (UIUserFormSetting)obj;
		return (this.mUserID == AnObject.mUserID && this.mFormName == AnObject.mFormName);
    
	}
	public override int GetHashCode()
	{
		return ("UIUserFormSetting" + mFormName + mUserID.ToString()).GetHashCode(); 
	}
	#endregion


	#region loading / saving
        internal static UIUserFormSetting NewItem(String FormName)
        {
            // The object initializer runs the FormName setter, so the new item is dirty as well as
            // new, and the next Update inserts it.
            return new UIUserFormSetting() { FormName = FormName };
        }

        internal static UIUserFormSetting GetItem(SafeDataReader dr)
        {
            UIUserFormSetting obj = new UIUserFormSetting();
            obj.Fetch(dr);
            return obj;
        }

        private void Fetch(SafeDataReader dr)
        {
            mUserID = dr.GetGuid("aUserID");
            mFormName = dr.GetString("aFormName");
            // The ALAYOUT column is read only when the database schema version is above 82. Below
            // that, mLayout stays null and LayoutDS returns an empty set.
            if (AyaBizUtils.GlobalX.DBSchemaVersion > 82)
                mLayout = dr.GetString("ALAYOUT");
            mOriginalUserID = mUserID;
            mOriginalFormName = mFormName;
            // Marks the loaded child as existing and clean, so Update skips it until a property
            // changes.
            MarkOld();
        }

        /// <summary>
        /// Runs on the parent's transaction and never commits itself; an exception propagates to
        /// the collection, which rolls back the whole batch.
        /// </summary>
        internal void Update(System.Data.IDbTransaction tr)
        {
            // if we're not dirty then don't update the database
            if (!IsDirty)
    			return;
            if (IsDeleted)
            {
                // if we're new then don't update the database
                if (!IsNew)
                {
                    DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aUIUserFormSetting WHERE aUserID=@UserID AND aFormName=@FormName");
                    cmd.AddInParameter("@UserID", DbType.String, mUserID);
                    cmd.AddInParameter("@FormName", DbType.String, mFormName);
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);
                }
                // After deletion the child is reset to new, so a later save would insert it again.
                MarkNew();
                return;
            }
            // perform the update
            DBCommandWrapper command = null;
            if (IsNew)
            {
                command = DBUtil.GetCommandFromSQL("INSERT INTO aUIUserFormSetting (aUserID, aFormName, aLayout) VALUES (@UserID, @FormName, @Layout)");

            }
            else
            {
                command = DBUtil.GetCommandFromSQL("UPDATE aUIUserFormSetting SET aUserID=@UserID, aFormName=@FormName, aLayout=@Layout WHERE aUserID=@OrigUserID AND aFormName=@OrigFormName");
            }
            command.AddInParameter("@UserID", DbType.Guid, mUserID);
            command.AddInParameter("@FormName", DbType.String, mFormName);
            command.AddInParameter("@Layout", DbType.String, mLayout);
            // Only the UPDATE statement refers to the original-key parameters.
            if (!IsNew)
            {
                command.AddInParameter("@OrigUserID", DbType.Guid, mOriginalUserID);
                command.AddInParameter("@OrigFormName", DbType.String, mOriginalFormName);
            }
            DBUtil.DB.ExecuteNonQuery(command, tr);
            // After a write the original keys follow the current ones, so the next UPDATE targets
            // the row that was just saved.
            mOriginalUserID = mUserID;
            mOriginalFormName = mFormName;
            MarkOld();//<-important! makes props not read only

        }
	#endregion
	
}
}
