/*
 * Represents one named right and its security level within a security group, as a child object
 * loaded and saved by its owning collection. Creating and loading check the caller's level for
 * "Object.SecurityGroup": above 2 to create and above 1 to load. A loaded right stays writable
 * only at level 3 or above, and never for one fixed group. Update writes the object inside the
 * caller's transaction as an insert, update or delete, after a concurrency check for stored rows.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.GarroNex.DAL;
using System.Security.Principal;
using System.Security.Cryptography;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	public class UserRight : BusinessBase
	{
		#region Business Methods
		//******************READ ONLY BOOL*******************
		//Don't serialize - doesn't need to be on both sides
		[NonSerialized()]
		private bool bReadOnly;

		private Guid mID;
		private Guid mSecurityGroupID;
		private string mRight = "";
		private SecurityLevelTypes mSecurityLevel;

		private SmartDate mCreated;
		private SmartDate mModified;
		private Guid mCreator;
		private Guid mModifier;

		/// <summary>
		/// Marked as a child so it is saved through its parent collection. The random ID and
		/// creation time stand until Fetch overwrites them from a row.
		/// </summary>
		private UserRight()
		{
			bReadOnly = false;

			MarkAsChild();

			mID = Guid.NewGuid();

			mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
			mModified = new SmartDate();

			mCreator = Guid.Empty;
			mModifier = Guid.Empty;
		}

		public Guid ID
		{
			get { return mID; }
		}

		public String Created
		{
			get { return mCreated.ToString(); }
		}

		public String Modified
		{
			get { return mModified.ToString(); }
		}

		public Guid Creator
		{
			get { return mCreator; }
		}

		public Guid Modifier
		{
			get { return mModifier; }
		}

		public Guid SecurityGroupID
		{
			get { return mSecurityGroupID; }
			set
			{
				// Throws rather than ignoring the change when read-only; assigning an equal value
				// leaves the dirty flag alone.
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mSecurityGroupID != value)
					{
						mSecurityGroupID = value;
						base.MarkDirty();
					}
				}
			}

		}

		public string Right
		{
			get { return mRight; }
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mRight != value)
					{
						mRight = value;
						base.MarkDirty();
					}
				}
			}

		}

		public SecurityLevelTypes SecurityLevel
		{
			get { return mSecurityLevel; }
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mSecurityLevel != value)
					{
						mSecurityLevel = value;
						base.MarkDirty();
					}
				}
			}

		}
		//*********************************************

		private void ThrowSetError()
		{
			// The message comes from the localized text table, with the object name filled into
			// the format string.
			throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.UserRight")));
		}

		public override string ToString()
		{
			return "UserRight" + mID.ToString();
		}

		/// <summary>
		/// Equality and the hash code both rest on mID alone, so two objects loaded from the same
		/// row compare equal.
		/// </summary>
		public override bool Equals(object obj)
		{
			if (obj == null) { return false; }
			if (this.GetType() != obj.GetType()) { return false; }
			UserRight compare = (UserRight)obj;
			return mID == compare.mID;
		}

		public override int GetHashCode()
		{
			return ("UserRight" + mID.ToString()).GetHashCode();
		}

		#endregion

        #region Factory Methods

		internal static UserRight NewItem(SecurityGroup obj)
		{
			// Level 3 may create and level 2 gets this exception. The new right takes the group's
			// ID straight into the field, without going through the setter.
			if (AyaBizUtils.Right("Object.SecurityGroup") > 2)
			{
				UserRight ret = new UserRight();
				ret.mSecurityGroupID = obj.ID;
				return ret;
			}
			else
			{
				throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.UserRight")));
			}
		}

		internal static UserRight GetItem(SafeDataReader dr)
		{
			// Level 2 may load a right, but Fetch then leaves it read-only.
			if (AyaBizUtils.Right("Object.SecurityGroup") > 1)
			{
				UserRight obj = new UserRight();
				obj.Fetch(dr);
				return obj;
			}
			else
			{
				throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.UserRight")));
			}
		}
		#endregion

		#region Data Access

		private void Fetch(SafeDataReader dr)
		{
			mID = dr.GetGuid("aID");
			mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
			mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
			mCreator = dr.GetGuid("aCreator");
			mModifier = dr.GetGuid("aModifier");
			mRight = dr.GetString("aRight");
			mSecurityGroupID = dr.GetGuid("aSecurityGroupID");
			mSecurityLevel = (SecurityLevelTypes)dr.GetInt16("aSecurityLevel");
			// Marks the loaded object as stored and unchanged.
			MarkOld();

			//Latch to set read only?
			if (mSecurityGroupID == new Guid("{FF0DE42A-0EA0-429B-9643-64355703E8D1}"))
			{
				bReadOnly = true;
			}
			else
			{
				bReadOnly = (AyaBizUtils.Right("Object.SecurityGroup") < 3);
			}
		}

		internal void Update(SecurityGroup obj, IDbTransaction tr)
		{
			// An object with no changes does no database work.
			if (!IsDirty) return;

			//Verify clean
			if (!IsNew)
			{
				// Compares the loaded modified time with the stored row first, so a row changed
				// elsewhere since loading is not overwritten.
				DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aUserRight");
			}

            if (IsDeleted)
            {
				// A right that never reached the database has no row to delete.
				if (!IsNew)
				{
					GARRATO.Data.DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM aUserRight WHERE aID = @ID;");
					cm.AddInParameter("@ID", DbType.Guid, mID);
					DBUtil.DB.ExecuteNonQuery(cm, tr);
				}

				MarkNew();		//it's a local user object, so calling MarkNew allows the object to be reused (and properly added to server list) without requiring the client to rebuild the list
				return;

            }

			// One timestamp feeds both the stored aModified and the in-memory value set after the
			// write.
			DateTime dtModified = DBUtil.CurrentWorkingDateTime;
    		GARRATO.Data.DBCommandWrapper command = null;

			if (IsNew)
			{
				// Inserts record the current user as both creator and modifier; updates leave
				// aCreated and aCreator as they are.
				command = DBUtil.GetCommandFromSQL("INSERT INTO aUserRight (aID, aSecurityGroupID, aRight, aSecurityLevel, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@SecurityGroupID,@Right,@SecurityLevel,@Created,@Modified,@CurrentUserID, @CurrentUserID)");
			}
			else
			{
				command = DBUtil.GetCommandFromSQL("UPDATE aUserRight SET aID=@ID, aSecurityGroupID=@SecurityGroupID, aRight=@Right, aSecurityLevel=@SecurityLevel, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
			}

			command.AddInParameter("@ID", DbType.Guid, mID);
			command.AddInParameter("@SecurityGroupID", DbType.Guid, mSecurityGroupID);
			command.AddInParameter("@Right", DbType.String, mRight);
			command.AddInParameter("@SecurityLevel", DbType.Int16, (int)mSecurityLevel);
			command.AddInParameter("@CurrentUserID", DbType.Guid, base.CurrentUserID);
			// Dates are kept in local time in memory and converted to UTC for storage, matching
			// the ToLocal calls in Fetch.
			command.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
			command.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtModified));

			DBUtil.DB.ExecuteNonQuery(command, tr);
			MarkOld();
			// Keeps the in-memory modified time equal to the stored one, so the next concurrency
			// check on this object passes.
			mModified.Date = dtModified;
		}

		#endregion
	}
}
