/*
 * Represents one skill that can be given to users, as a child object with a name, description and
 * active flag, saved inside a caller's transaction. Rights for "Object.UserSkill" control access:
 * above 1 to load or search, above 2 to create, and 3 or more to edit a loaded skill. The Name
 * setter keeps two validation rules: a name is required and may be at most 255 characters. Saving
 * also keeps the skill's search keywords up to date, and GetSearchResult builds a ranked search
 * hit from the stored row.
 */
using System;
using System.Data;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.GarroNex.DAL;
using System.Security.Principal;
using System.Security.Cryptography;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	public class UserSkill : BusinessBase
	{
		#region  Business Methods

		private Guid mID;
		private string mName;
		private string mDescription = "";
		private bool mActive;

		private SmartDate mCreated;
		private SmartDate mModified;
		private Guid mCreator;
		private Guid mModifier;

		//object writable flag
		[NonSerialized()]
		private bool bReadOnly;

		/// <summary>
		/// Setting Name through the property runs the validation, so a new skill starts with
		/// NameRequired broken. The change from null to "" counts as a change, and its length 0
		/// asserts the rule.
		/// </summary>
		private UserSkill()
		{
			MarkAsChild();

			bReadOnly = false;//default to writable
			mID = Guid.NewGuid();
			this.Name = "";
			mActive = true;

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

		public string Name
		{
			get { return mName; }
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mName != value)
					{
						mName = value;
						// Each Assert marks its rule broken when the condition is true and clears
						// it otherwise; for example, a 256-character name breaks only NameLength.
						base.BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,UserSkill.Label.Name", "Name", value.Length == 0);
						base.BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,UserSkill.Label.Name", "Name", value.Length > 255);
						base.MarkDirty();
					}
				}
			}
		}

		public bool Active
		{
			get { return mActive; }
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mActive != value)
					{
						mActive = value;
						base.MarkDirty();
					}
				}
			}
		}

		public string Description
		{
			get { return mDescription; }
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mDescription != value)
					{
						mDescription = value;
						base.MarkDirty();
					}
				}
			}
		}

		private void ThrowSetError()
		{
			throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.UserSkill")));
		}

		public override string ToString()
		{
			return "UserSkill" + mID.ToString();
		}

		public override bool Equals(object obj)
		{
			if (obj == null) { return false; }
			if (this.GetType() != obj.GetType()) { return false; }
			UserSkill compare = (UserSkill)obj;
			return mID == compare.mID;
		}

		public override int GetHashCode()
		{
			return ("UserSkill" + mID.ToString()).GetHashCode();
		}


		public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
		{
			// Users below level 2 get an empty result instead of an exception, as does an ID with
			// no row.
			if (AyaBizUtils.Right("Object.UserSkill") < 2) return new SearchResult();

			SearchResult ret = new SearchResult();
			StringBuilder sb = new StringBuilder();

			SafeDataReader dr = null;
			try
			{
				dr = DBUtil.GetReaderFromSQLString("SELECT aCreated, aModified, aCreator, aModifier, aName,  aDescription FROM aUserSkill WHERE (aID = @ID)", ID);
				if (!dr.Read())
				{
					return new SearchResult();
				}
				else
				{
					ret.Description = dr.GetString("aName");
					// Name and description are joined with a space and trimmed before ranking, so
					// an empty description leaves just the name, such as "Welding".
					sb.Append(ret.Description);
					sb.Append(" ");
					sb.Append(dr.GetString("aDescription"));
					ret.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
					ret.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
					ret.Creator = dr.GetGuid("aCreator");
					ret.Modifier = dr.GetGuid("aModifier");
				}
			}
			finally
			{
				if (dr != null)
				{
					dr.Close();
				}
			}

			ExtractAndRank er = new ExtractAndRank();
			er.Process(sb.ToString().Trim(), searchTerms);
			ret.Extract = er.Extract;
			ret.Rank = er.Ranking;
			// The skill is its own root object in search results.
			ret.AncestorRootObjectID = ID;
			ret.AncestorRootObjectType = RootObjectTypes.UserSkill;
			return ret;

		}

		#endregion

		#region Factory Methods

		internal static UserSkill NewItem()
		{
			if (AyaBizUtils.Right("Object.UserSkill") > 2)
			{
				return new UserSkill();
			}
			else
			{
				throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.UserSkill")));
			}
		}

		internal static UserSkill GetItem(SafeDataReader dr)
		{
			if (AyaBizUtils.Right("Object.UserSkill") > 1)
			{
				UserSkill obj = new UserSkill();
				obj.Fetch(dr);
				return obj;
			}
			else
			{
				throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.UserSkill")));

			}
		}

		#endregion
        #region  Data Access & Object Fetch
        private void Fetch(SafeDataReader dr)
        {
            mID = dr.GetGuid("aID");
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            // Assigned through the setter so the stored name is checked against the rules. This
            // works because bReadOnly is still false from the constructor and is set only after
            // MarkOld.
            Name = dr.GetString("aName");
            mDescription = dr.GetString("aDescription");
			mActive = dr.GetBoolean("AACTIVE");
			// Clears the new and dirty state that the Name setter left behind.
			MarkOld();

			bReadOnly = (AyaBizUtils.Right("Object.UserSkill") < 3);

		}


		public static Guid GetIDFromName(string Name)
		{
			// Looks the ID up by the ANAME column of AUSERSKILL.
			return GuidFetcher.GetItem("AUSERSKILL", "ANAME", Name);
		}



		internal void Update(IDbTransaction tr)
        {

			if (!IsDirty) return;

			//Verify clean
			if (!IsNew)
			{
				// Stops the save when the stored row's modified time no longer matches the loaded
				// one.
				DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aUserSkill");
			}

            if (IsDeleted)
            {
				if (!IsNew)
				{
					GARRATO.Data.DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM aUserSkill WHERE aID = @ID;");
					cm.AddInParameter("@ID", DbType.Guid, mID);
					DBUtil.DB.ExecuteNonQuery(cm, tr);

					// Drops the skill's search keywords in the same transaction as the row.
					DBUtil.RemoveKeywords(tr, RootObjectTypes.UserSkill, mID);
				}

				MarkNew();		//it's a local user object, so calling MarkNew allows the object to be reused (and properly added to server list) without requiring the client to rebuild the list
				return;

            }

			DateTime dtModified = DBUtil.CurrentWorkingDateTime;

            GARRATO.Data.DBCommandWrapper command = null;

            if (IsNew)
            {
                command = DBUtil.GetCommandFromSQL("INSERT INTO aUserSkill (aID, AACTIVE, aName, aDescription, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@Active, @Name,@Description,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
            }
            else
            {
                command = DBUtil.GetCommandFromSQL("UPDATE aUserSkill SET aID=@ID, AACTIVE=@Active, aName=@Name, aDescription=@Description, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }

			command.AddInParameter("@Active", DbType.Boolean, mActive);
			// The description goes in as a large-string parameter, while the name is limited to
			// 255 characters by the rules.
			command.AddLargeStringInParameter("@Description", mDescription);
			command.AddInParameter("@Name", DbType.String, mName);
            command.AddInParameter("@ID", DbType.Guid, mID);
            command.AddInParameter("@CurrentUserID", DbType.Guid, base.CurrentUserID);
            command.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            command.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtModified));

            DBUtil.DB.ExecuteNonQuery(command, tr);

			// Runs before MarkOld so that IsNew still tells ProcessKeywords whether this was an
			// insert; the keywords are built from the name and description.
			DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.UserSkill, IsNew, AyaBizUtils.Break(false, new string[] {mName , mDescription }));


			MarkOld();
            // Keeps the in-memory modified time equal to the stored one for the next concurrency
            // check.
            mModified.Date = dtModified;
        }


        #endregion

    }
}
