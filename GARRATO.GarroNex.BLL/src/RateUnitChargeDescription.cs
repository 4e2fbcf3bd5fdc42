/*
 * Holds one rate unit charge description: a name, an optional plural name, an active flag and
 * creation and modification stamps. Instances are made only through NewItem, for a new record, or
 * GetItem, which loads a data reader row through Fetch. Setters throw when the object was loaded
 * without write rights. Otherwise they record broken rules and mark the object dirty. A parent
 * calls Update inside its own transaction to delete, insert or update the row, after a concurrency
 * check on the modified stamp.
 */
using System;
using CSLA;
using CSLA.Data;
using System.Data;
using System.Security;
using GARRATO.Data;
using System.Security.Principal;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	public class RateUnitChargeDescription : BusinessBase
	{
		#region Business Properties and Methods
		//Standard business class properties
		private bool bReadOnly;
		/// <summary>
		/// The identity that Equals and GetHashCode rely on.
		/// </summary>
		private Guid mID;
		private string mName;
		private string mNamePlural ="";
		private bool mActive;
		private SmartDate mCreated;
		private SmartDate mModified;
		private Guid mCreator;
		private Guid mModifier;

		//Construction/init
		private RateUnitChargeDescription()
		{
			//no default public constructor: use factory method instead
			MarkAsChild();
			bReadOnly = false;
			mID = System.Guid.NewGuid();
			// This goes through the Name setter, where null differs from "", so a new item starts
			// with the NameRequired rule broken and stays invalid until a name is set.
			Name = "";
			Active = true;
			mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
			// The modified stamp stays empty until Update writes the row.
			mModified = new SmartDate();
			mCreator = System.Guid.Empty;
			mModifier = System.Guid.Empty;
		}

		//Public properties

		public Guid ID
		{
			get
			{
				return mID;
			}
		}

		public string Created
		{
			get
			{
				return mCreated.ToString();
			}
		}

		public string Modified
		{
			get
			{
				return mModified.ToString();
			}
		}

		public Guid Creator
		{
			get
			{
				return mCreator;
			}
		}

		public Guid Modifier
		{
			get
			{
				return mModifier;
			}
		}

		public string Name
		{
			get
			{
				return mName;
			}
			set
			{
				// ThrowSetError always throws, so the return is never reached.
				if (bReadOnly) { ThrowSetError(); return; }
				if (mName != value)
				{
					mName = value;
					//validate the value (if rules are simple)
					BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,RateUnitChargeDescription.Label.Name", "Name", value.Length == 0);
					// A 255-character name passes, but a 256-character name breaks NameLength.
					BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,RateUnitChargeDescription.Label.Name", "Name", value.Length>255);
					MarkDirty();
				}
			}
		}

		public string NamePlural
		{
			get
			{
				return mNamePlural;
			}
			set
			{
				if (bReadOnly) { ThrowSetError(); return; }
				if (mNamePlural != value)
				{
					mNamePlural = value;
					//name can be empty note
					MarkDirty();
				}
			}
		}

		public bool Active
		{
			get
			{
				return mActive;
			}
			set
			{
				if (bReadOnly) { ThrowSetError(); return; }
				if (mActive != value)
				{
					mActive = value;
					MarkDirty();
				}
			}
		}

		private void ThrowSetError()
		{
			// The localized format string receives the localized object name as its argument.
			throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.RateUnitChargeDescription")));
		}

		//override ToString
		public override string ToString()
		{
			return "RateUnitChargeDescription" + mID.ToString();

		}

		//override Equals
		public override bool Equals(object obj)
		{
			// Comparing exact runtime types means an instance of a derived type never equals a
			// base instance, even with the same ID.
			if (obj == null || this.GetType() != obj.GetType())
			{
				return false;
			}
			RateUnitChargeDescription comparisonObject = (RateUnitChargeDescription)obj;

			return this.mID == comparisonObject.mID;
		}

		//override GetHashCode
		public override int GetHashCode()
		{
			// The hash is built from the same ID-based string as ToString, so objects that are
			// equal by ID hash alike.
			return ("RateUnitChargeDescription" + mID.ToString()).GetHashCode();
		}



		//Factory Methods
		internal static RateUnitChargeDescription NewItem()
		{
			//authorize
			if (AyaBizUtils.Right("Object.RateUnitChargeDescription") > (int)SecurityLevelTypes.ReadOnly)
			{
				// Creation needs a right above ReadOnly, so read-only users get a
				// SecurityException instead.
				return new RateUnitChargeDescription();
			}
			else
			{
				throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.RateUnitChargeDescription")));
			}
		}

		internal static RateUnitChargeDescription GetItem(SafeDataReader dr)
		{
			//authorize
			if (AyaBizUtils.Right("Object.RateUnitChargeDescription") > (int)SecurityLevelTypes.NoAccess)
			{
				// Reading needs only a right above NoAccess, and Fetch then decides whether the
				// object is editable.
				RateUnitChargeDescription obj = new RateUnitChargeDescription();
				obj.Fetch(dr);
				return obj;
			}
			else
			{
				throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.RateUnitChargeDescription")));
			}
		}

		//this special get item method is used when we only have perhaps the Name from a join and want the Guid
		public static Guid GetIDFromName(string Name)
		{
			// Looks up the ID in the ARATEUNITCHARGEDESCRIPTION table by matching the ANAME column
			// against the given name.
			return GuidFetcher.GetItem("ARATEUNITCHARGEDESCRIPTION","ANAME",Name);
		}

		#endregion

		#region Stored Procedures used to Load and Update Business Class (SPROC's)


		//Fetch and Init values and set initial state
		private void Fetch(SafeDataReader dr)
		{
			mID = dr.GetGuid("aID");
			mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
			mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
			mCreator = dr.GetGuid("aCreator");
			mModifier = dr.GetGuid("aModifier");
			// These setters run while bReadOnly is still false from the constructor, so they
			// validate the loaded values. MarkOld then clears the dirty state they cause, and
			// bReadOnly is set last so the setters do not throw during loading.
			Name = dr.GetString("aName");
			Active = dr.GetBoolean("AACTIVE");
			NamePlural = dr.GetString("aNamePlural");
			//mark old
			MarkOld();
			// check rights
			bReadOnly = AyaBizUtils.Right("Object.RateUnitChargeDescription") < (int)SecurityLevelTypes.ReadWrite;

		}

		//called by parent
		internal void Update(IDbTransaction tr)
		{
			//Check if dirty
			if (!IsDirty) return;
			//Check that data hasn't changed since it was initially loaded
			if (!this.IsNew)
				//Is safe to update
				DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aRateUnitChargeDescription");
			// A deleted item that was never saved has no row, so nothing is sent to the database
			// for it.
			if (IsDeleted)
			{
				//Delete item
				if (!IsNew)
				{
					DBCommandWrapper cmd = DBUtil.GetCommandFromSQL(
						@"DELETE FROM aRateUnitChargeDescription WHERE aID = @ID;");
					cmd.AddInParameter("@ID", DbType.Guid, mID);
					DBUtil.DB.ExecuteNonQuery(cmd, tr);
				}
				// Resetting to new means a later save of this object would insert it again.
				MarkNew();
			}
			else
			{
				//Insert or Update item

				//Save this in case it's needed to set local property
				DateTime dtNow = DBUtil.CurrentWorkingDateTime;

				DBCommandWrapper cmd = null;
				if (this.IsNew)
				{
					cmd = DBUtil.GetCommandFromSQL(
						@"INSERT INTO aRateUnitChargeDescription (aID, aName,  AACTIVE, aNamePlural, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@Name,@Active,@NamePlural,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
				}
				else
				{
					cmd = DBUtil.GetCommandFromSQL(
						@"UPDATE aRateUnitChargeDescription SET aID=@ID, aName=@Name, AACTIVE=@Active, aNamePlural=@NamePlural, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
				}
				// One parameter set serves both statements, and the UPDATE simply leaves @Created
				// unused.
				cmd.AddInParameter("@Name", DbType.String, mName);
				cmd.AddInParameter("@NamePlural", DbType.String, mNamePlural);
				cmd.AddInParameter("@Active", DbType.Boolean, mActive);
				cmd.AddInParameter("@ID", DbType.Guid, mID);
				// On insert, both creator and modifier are set to the current user. The UPDATE
				// changes only the modifier.
				cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
				cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
				// dtNow is captured once so that the same moment is stored as UTC and kept locally
				// in mModified, which the next concurrency check compares against.
				cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNow));
				DBUtil.DB.ExecuteNonQuery(cmd, tr);

				//mark old
				MarkOld();
				//set local value
				mModified.Date = dtNow;
			}
		}

		#endregion

	}
}
