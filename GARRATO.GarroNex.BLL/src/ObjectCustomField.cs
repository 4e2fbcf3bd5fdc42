/*
 * Holds the settings for one custom field of one object, identified by the pair of object name and
 * field name, and writes them to the aObjectCustomField table. Items are created through NewItem
 * or loaded from a reader row by GetItem. Callers then change them through property setters that
 * mark the item dirty. The owning collection later calls Update with its transaction, which
 * deletes, inserts or updates the row depending on the item's deleted and new flags.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// ObjectCustomField business object (table aObjectCustomField.)
	///</summary>
	[Serializable()]
	public class ObjectCustomField : BusinessBase
	{
		#pragma warning disable 0169
		#region  Business Properties and Methods 

		/// <summary>
		/// Set to the working date when the item is constructed and replaced by the stored value on
		/// fetch; it is exposed only as text.
		/// </summary>
		private SmartDate mCreated;
		public string Created
		{
			get{return mCreated.ToString();}
		}
		/// <summary>
		/// Empty until a fetch or a successful save sets it, so Modified reads as SmartDate's empty
		/// text for an item that was never saved.
		/// </summary>
		private SmartDate mModified;
		public string Modified
		{
			get{return mModified.ToString();}
		}
		/// <summary>
		/// Creator and modifier stay Guid.Empty on a new item; Update writes the current user ID to
		/// the database but does not copy it back into these fields.
		/// </summary>
		private Guid mCreator;
		public Guid Creator
		{
			get{return mCreator;}
		}
		private Guid mModifier;
		public Guid Modifier
		{
			get{return mModifier;}
		}


		private String mObjectName= "";
		public string ObjectName
		{
			get
			{return mObjectName;}
			set
			{
				// Assigning the value already held leaves the dirty flag alone, so Update, which
				// acts only on dirty items, skips an item that was not really changed.
				if (mObjectName!= value)
				{
					mObjectName= value;
					MarkDirty();
				}
			}
		}


		private String mFieldName= "";
		public string FieldName
		{
			get
			{return mFieldName;}
			set
			{
				if (mFieldName!= value)
				{
					mFieldName= value;
					MarkDirty();
				}
			}
		}

		private bool mVisible;
		public bool Visible
		{
			get{return mVisible;}
			set
			{
				if(mVisible!=value)
				{
					mVisible=value;
					MarkDirty();
				}
			}
		}



		/// <summary>
		/// New items default to Text until FieldType is set; the value is stored in the table as a
		/// 16-bit integer.
		/// </summary>
		private FormFieldDataTypes mFieldType =FormFieldDataTypes.Text	;
		public FormFieldDataTypes FieldType
		{
			get
			{return mFieldType;}
			set
			{
				if (mFieldType != value)
				{
					mFieldType = value;
					MarkDirty();
				}
			}
		}

		#region ToString Equals GetHashCode

		public override string ToString()
		{
			return "ObjectCustomField" + this.mObjectName + this.mFieldName;
		}

		/// <summary>
		/// Equality ignores visibility and field type: two items are equal when both object name
		/// and field name match, which is what the collections' Contains and ContainsDeleted checks
		/// rely on.
		/// </summary>
		public override bool Equals(object obj)
		{
			
			if (obj == null || GetType() != obj.GetType())
				return false;
			ObjectCustomField o = (ObjectCustomField) obj;
			return (mObjectName == o.mObjectName && mFieldName == o.mFieldName);
		}

		public override int GetHashCode()
		{
			// Hashes the same concatenation that ToString returns, so two equal items, having the
			// same name pair, always get the same hash.
			return ("ObjectCustomField" + this.mObjectName + this.mFieldName).GetHashCode();
		}

		#endregion

		#endregion

		#region  Base Methods 
		//Base Methods  ->these are the methods invoked by client

		private ObjectCustomField()
		{	/* require use of factory methods */
			// Marked as a child so it is saved through its collection's transaction rather than on
			// its own.
			MarkAsChild();
			mCreated= new SmartDate(DBUtil.CurrentWorkingDateTime);
			mModified= new SmartDate();
			mCreator=System.Guid.Empty;
			mModifier=System.Guid.Empty;
		}

		#endregion   //End Base Methods 

		#region Factory Methods 

		internal static ObjectCustomField NewItem(string sObjectName, string sFieldName)
		{
			ObjectCustomField result;
			result = new ObjectCustomField();
			//load defaults-assign to private properties not public properties(so ID columns don't get flagged as new column values)
			result.mObjectName = sObjectName;
			result.mFieldName=sFieldName;

			return result;
		}

		/// <summary>
		/// Builds an item from the reader's current row, so the caller must already have advanced
		/// the reader with Read.
		/// </summary>
		internal static ObjectCustomField GetItem(SafeDataReader dr)
		{
			ObjectCustomField result=new ObjectCustomField();
			result.Fetch(dr);
			return result;
		}


		#endregion

		#region Data Access 

//fetch handled by collection

		#endregion //Data Access

		#region Data Access - Update

		internal void Update(System.Data.IDbTransaction tr)
		{

			// A clean item issues no SQL at all.
			if(base.IsDirty)
			{
				if(this.IsDeleted)
				{
					// An item that was never stored has no row, so deleting a new item only resets
					// its flags.
					if(!this.IsNew)
					{
						GARRATO.Data.DBCommandWrapper dbWrapperInner = DBUtil.GetCommandFromSQL("DELETE FROM aObjectCustomField WHERE aObjectName=@ObjectName AND aFieldName=@FieldName");
						dbWrapperInner.AddInParameter("@ObjectName", DbType.String, mObjectName);
						dbWrapperInner.AddInParameter("@FieldName", DbType.String, mFieldName);
						DBUtil.DB.ExecuteNonQuery(dbWrapperInner, tr);
					}
					//Mark Me As New So I can be updated again!
					base.MarkNew();
				}
				else
				{
					// One timestamp is taken so that the stored aModified and the in-memory
					// mModified agree after the save.
					DateTime modNow=DBUtil.CurrentWorkingDateTime;
					GARRATO.Data.DBCommandWrapper dbWrapper=null;
					if(this.IsNew)
					{
						dbWrapper = DBUtil.GetCommandFromSQL("INSERT INTO aObjectCustomField (aObjectname, aFieldName, aVisible, aFieldType, aCreated,aModified, aCreator,aModifier) VALUES (@ObjectName,@FieldName,@Visible,@FieldType, @Created,@Modified, @CurrentUserID,@CurrentUserID)");
					}
					else
					{
						// The row is found by the same object and field name that the statement
						// sets, both taken from the item's current values.
						dbWrapper = DBUtil.GetCommandFromSQL("UPDATE aObjectCustomField SET aObjectName=@ObjectName, aFieldName=@FieldName, aVisible=@Visible, aFieldType=@FieldType, aModifier=@CurrentUserID, aModified=@Modified WHERE aObjectName=@ObjectName AND aFieldName=@FieldName");
					}
					dbWrapper.AddInParameter("@ObjectName", DbType.String, mObjectName);
					dbWrapper.AddInParameter("@FieldName", DbType.String, mFieldName);
					dbWrapper.AddInParameter("@Visible", DbType.Boolean,mVisible);
					dbWrapper.AddInParameter("@FieldType", DbType.Int16,(int)mFieldType);
					// On insert this one parameter fills both aCreator and aModifier.
					dbWrapper.AddInParameter("@CurrentUserID", DbType.Guid,base.CurrentUserID);
					// Dates are converted to UTC for storage; Fetch converts them back with
					// ToLocal.
					dbWrapper.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
					dbWrapper.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(modNow));
					DBUtil.DB.ExecuteNonQuery(dbWrapper, tr);
					//New dates set to mirror database values
					base.MarkOld();//This method required to set flag to allow savign of BO after it is set New
					mModified.Date=modNow;
				}
			}
		}
		#endregion //data access update

		#region  Fetch 

		/// <summary>
		/// Reads every column by name, and the closing MarkOld clears the new flag so the next
		/// Update issues an UPDATE rather than an INSERT.
		/// </summary>
		private void Fetch(SafeDataReader dr)
		{
			// Value properties
			this.mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
			this.mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
			this.mCreator = dr.GetGuid("aCreator");
			this.mModifier = dr.GetGuid("aModifier");
			this.mObjectName= dr.GetString("aObjectName");
			this.mFieldName= dr.GetString("aFieldName");
			this.mVisible= dr.GetBoolean("aVisible");
			// Read as a 16-bit integer and cast to the enum, matching the Int16 parameter that
			// Update writes.
			this.mFieldType= (FormFieldDataTypes)dr.GetInt16("aFieldType");
			// mark old 
			base.MarkOld();
		}
		#endregion
#pragma warning restore 0169 
	}
}
