/*
 * Keeps one contract record as a CSLA business object and gates every create, fetch, edit and
 * delete by the level that AyaBizUtils.Right returns for "Object.Contract". The static factories
 * pack the ID into a Criteria and call the DataPortal, which runs DataPortal_Fetch or
 * DataPortal_Delete. DataPortal_Update inserts, updates or deletes the aContract row, then saves
 * the child rate and document collections and the search keywords in the same transaction. The
 * bReadOnly flag is set at the end of a fetch from the right level, and while it is true every
 * setter throws a SecurityException. IsValid and IsDirty also take in both child collections, and
 * GetSearchResult is a separate read path that builds a ranked search extract.
 */
using System;
using System.Data;
using System.Security;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	[Serializable]
	public class Contract : BusinessBase
	{
		/// <summary>
		/// While this is true every setter throws through ThrowSetError and changes nothing. The
		/// constructor clears it, so a new object is always writable; DataPortal_Fetch sets it
		/// last, from the user's right level.
		/// </summary>
		private bool bReadOnly = false;
		private Guid mID;
		private string mNotes = "";
		private string mName = "";
		private SmartDate mCreated;
		/// <summary>
		/// Holds the time of the last save. DataPortal_Update hands it to DBUtil.CheckSafeToUpdate
		/// before writing an existing row and replaces it after a commit. A new contract starts
		/// with an empty SmartDate.
		/// </summary>
		private SmartDate mModified;
		/// <summary>
		/// Guid.Empty on a new object and filled only by a fetch; the insert and update statements
		/// write CurrentUserID to these columns rather than reading these fields.
		/// </summary>
		private Guid mCreator;
		private Guid mModifier;
		private bool mActive;
		private AssignedDocs mDocs;
		private decimal mDiscountParts = 0;
		private bool mContractRatesOnly = false;
		private ContractRates mContractRates;
		/// <summary>
		/// New contracts start with Region.DefaultRegionID. GetSearchResult reads the stored region
		/// of a record and returns an empty result when it is outside the user's region.
		/// </summary>
		private Guid mRegionID;

		#region user code
		private string mCustom1 = "";
		private string mCustom2 = "";
		private string mCustom3 = "";
		private string mCustom4 = "";
		private string mCustom5 = "";
		private string mCustom6 = "";
		private string mCustom7 = "";
		private string mCustom8 = "";
		private string mCustom9 = "";
		private string mCustom0 = "";
		/// <summary>
		/// Stays null until CanWiki is first read, then caches the answer from
		/// WikiPage.ShowWikiLink for the life of this instance.
		/// </summary>
		private bool? bCanWiki = null;
		#endregion

		#region  Business Properties and Methods 

		//Core

		// Primary Key
		public Guid ID
		{
			get
			{
				return mID;
			}
		}	// end property ID

		public string Created
		{
			get
			{
				return mCreated.ToString();
			}
		}	// end property Created;

		public string Modified
		{
			get
			{
				return mModified.ToString();
			}
		}	// end property Modified;

		public Guid Creator
		{
			get
			{
				return mCreator;
			}
		}	// end property Creator;

		public Guid Modifier
		{
			get
			{
				return mModifier;
			}
		}	// end property Modifier;

		public bool Active
		{
			get
			{
				return mActive;
			}
			set
			{
				// The read-only check runs before any comparison. ThrowSetError always throws, so
				// the return after it is never reached.
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}	// end if

				// Only a real change marks the object dirty, so assigning the current value leaves
				// IsDirty unchanged.
				if (mActive != value)
				{
					mActive = value;
					MarkDirty();
				}	// end if
			}
		}	// end property Active

		public string Notes
		{
			get
			{
				return mNotes;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}	// end if

				if (mNotes != value)
				{
					mNotes = value;
					MarkDirty();
				}	// end if
			}
		}	// end property Notes

		public AssignedDocs Docs
		{
			get
			{
				return mDocs;
			}
		}	// end property Docs

		//End Core




		public string Name
		{
			get
			{
				return mName;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}	// end if

				if (mName != value)
				{
					mName = value;
					MarkDirty();
				}	// end if
			}
		}	// end property Name

		public decimal DiscountParts
		{
			get
			{
				return mDiscountParts;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}	// end if

				if (mDiscountParts != value)
				{
					mDiscountParts = value;
					MarkDirty();
				}	// end if
			}
		}	// end property DiscountParts

		// ContractRates

		public ContractRates Rates
		{
			get
			{
				return mContractRates;
			}
		} // Rates

		public bool ContractRatesOnly
		{
			get
			{
				return mContractRatesOnly;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}	// end if

				if (mContractRatesOnly != value)
				{
					mContractRatesOnly = value;
					MarkDirty();
				}	// end if
			}
		}	// end property ContractRatesOnly

		public Guid RegionID
		{
			get
			{
				return mRegionID;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}	// end if

				if (mRegionID != value)
				{
					mRegionID = value;
					// The rule is broken while the value is Guid.Empty and cleared by any other
					// value. It is only evaluated on a change, so the default region set in the
					// constructor, or a region loaded by a fetch, is not tested here.
					BrokenRules.Assert("RegionIDRequired", "Error.Object.RequiredFieldEmpty,O.Region", "RegionID", value == Guid.Empty);
					MarkDirty();
				}	// end if
			}
		}


		// ------ USER CODE ------

		public string Custom1
		{
			get
			{
				return mCustom1;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}

				if (mCustom1 != value)
				{
					mCustom1 = value;
					// The Custom1Length rule breaks for more than 500 characters. For example, a
					// 501-character string makes IsValid false until a string of 500 characters or
					// fewer is assigned. Custom2 to Custom0 repeat this pattern, each with its own
					// rule name.
					BrokenRules.Assert("Custom1Length", "Error.Object.FieldLengthExceeded500,Contract.Label.Custom1", "Custom1", value.Length > 500);
					MarkDirty();
				}	// end if
			}
		}	// end property Custom1

		public string Custom2
		{
			get
			{
				return mCustom2;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}

				if (mCustom2 != value)
				{
					mCustom2 = value;
					BrokenRules.Assert("Custom2Length", "Error.Object.FieldLengthExceeded500,Contract.Label.Custom2", "Custom2", value.Length > 500);
					MarkDirty();
				}	// end if
			}
		}	// end property Custom2

		public string Custom3
		{
			get
			{
				return mCustom3;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}

				if (mCustom3 != value)
				{
					mCustom3 = value;
					BrokenRules.Assert("Custom3Length", "Error.Object.FieldLengthExceeded500,Contract.Label.Custom3", "Custom3", value.Length > 500);
					MarkDirty();
				}	// end if
			}
		}	// end property Custom3

		public string Custom4
		{
			get
			{
				return mCustom4;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}

				if (mCustom4 != value)
				{
					mCustom4 = value;
					BrokenRules.Assert("Custom4Length", "Error.Object.FieldLengthExceeded500,Contract.Label.Custom4", "Custom4", value.Length > 500);
					MarkDirty();
				}	// end if
			}
		}	// end property Custom4

		public string Custom5
		{
			get
			{
				return mCustom5;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}

				if (mCustom5 != value)
				{
					mCustom5 = value;
					BrokenRules.Assert("Custom5Length", "Error.Object.FieldLengthExceeded500,Contract.Label.Custom5", "Custom5", value.Length > 500);
					MarkDirty();
				}	// end if
			}
		}	// end property Custom5

		public string Custom6
		{
			get
			{
				return mCustom6;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}

				if (mCustom6 != value)
				{
					mCustom6 = value;
					BrokenRules.Assert("Custom6Length", "Error.Object.FieldLengthExceeded500,Contract.Label.Custom6", "Custom6", value.Length > 500);
					MarkDirty();
				}	// end if
			}
		}	// end property Custom6

		public string Custom7
		{
			get
			{
				return mCustom7;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}

				if (mCustom7 != value)
				{
					mCustom7 = value;
					BrokenRules.Assert("Custom7Length", "Error.Object.FieldLengthExceeded500,Contract.Label.Custom7", "Custom7", value.Length > 500);
					MarkDirty();
				}	// end if
			}
		}	// end property Custom7

		public string Custom8
		{
			get
			{
				return mCustom8;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}

				if (mCustom8 != value)
				{
					mCustom8 = value;
					BrokenRules.Assert("Custom8Length", "Error.Object.FieldLengthExceeded500,Contract.Label.Custom8", "Custom8", value.Length > 500);
					MarkDirty();
				}	// end if
			}
		}	// end property Custom8

		public string Custom9
		{
			get
			{
				return mCustom9;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}

				if (mCustom9 != value)
				{
					mCustom9 = value;
					BrokenRules.Assert("Custom9Length", "Error.Object.FieldLengthExceeded500,Contract.Label.Custom9", "Custom9", value.Length > 500);
					MarkDirty();
				}	// end if
			}
		}	// end property Custom9

		public string Custom0
		{
			get
			{
				return mCustom0;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}

				if (mCustom0 != value)
				{
					mCustom0 = value;
					// Custom0 follows the same 500-character rule. It is listed last among the
					// properties, but GetSearchResult appends it first among the custom fields.
					BrokenRules.Assert("Custom0Length", "Error.Object.FieldLengthExceeded500,Contract.Label.Custom0", "Custom0", value.Length > 500);
					MarkDirty();
				}	// end if
			}
		}	// end property Custom0





		//core ------
		public bool CanWiki
		{
			get
			{
				// The link check runs once per instance; later reads return the cached value even
				// if rights or wiki content change.
				if (bCanWiki == null)
				{
					bCanWiki = WikiPage.ShowWikiLink(RootObjectTypes.Contract, mID);
				}
				return (bool)bCanWiki;
			}
		}



		private void ThrowSetError()
		{
			// Formats the localized "not authorized to change" text with the localized contract
			// name. This is the only way a setter on a read-only object ends.
			throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Contract")));
		}	// end function

		public override string ToString()
		{
			// Identity is the ID alone. GetHashCode hashes this same string, so two instances with
			// equal IDs give equal hashes, which is consistent with Equals.
			return "Contract" + mID.ToString();
		}	// end function

		public override bool Equals(object obj)
		{
			// Requires the exact same runtime type and then compares IDs only, so two instances
			// holding different field values for one record are still equal.
			if (obj == null || GetType() != obj.GetType())
			{
				return false;
			}	// end if
			Contract obCompare = (Contract)obj;
			return mID == obCompare.mID;
		}	// end function	

		public override int GetHashCode()
		{
			return ("Contract" + mID.ToString()).GetHashCode();
		}	// end function

		/// <summary>
		/// Private, so it is reached only through NewItem after the right-level check. Active is
		/// assigned through its property while bReadOnly is false; because mActive starts false,
		/// that assignment marks the new object dirty.
		/// </summary>
		private Contract()
		{
			// Constructor for all new Contracts
			bReadOnly = false;
			mID = System.Guid.NewGuid();
			this.Active = true;
			mContractRates = ContractRates.NewItems();
			mDocs = AssignedDocs.NewItems();
			// The creation time is taken from the working clock when the object is built, not when
			// it is saved; DataPortal_Update converts it to UTC on insert.
			mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
			mModified = new SmartDate();
			mCreator = Guid.Empty;
			mModifier = Guid.Empty;
			mRegionID = Region.DefaultRegionID;
		}	// end function



		#endregion  Business Properties and Methods 

		#region Factory Methods 


		public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
		{
			// The right levels in this file are: level 2 or more to search or fetch, above 2 to
			// create or edit, and above 3 to delete. Below 2 an empty result is returned instead
			// of an exception.
			if (AyaBizUtils.Right("Object.Contract") < 2)
			{
				return new SearchResult();
			}

			SearchResult oResult = new SearchResult();
			StringBuilder SB = new StringBuilder();
			SafeDataReader dr = null;
			try
			{
				// Fetches the searchable columns of one row through the @ID parameter. The reader
				// is closed in the finally block on every path, including both early returns.
				dr = DBUtil.GetReaderFromSQLString("SELECT " +
						"aRegionID" +
						", aCreator, aModifier, aCreated, aModified" +
						", aName, " +
						" aNotes" +
						", aCustom1, aCustom2, aCustom3, aCustom4, aCustom5, " +
						" aCustom6, aCustom7, aCustom8, aCustom9, aCustom0 " +
							"FROM aContract WHERE (aID = @ID)", ID);
				if (dr.Read())
				{
					//Security #1- you must have rights to this object type at this level (check at function start)
					//Security #2- you must be in the same region as the object to see it
					if (!AyaBizUtils.InYourRegion(dr.GetGuid("aRegionID")))
					{
						// A record outside the user's region yields the same empty result as a
						// missing row, so the caller cannot tell the two cases apart.
						return new SearchResult();  //ie invalid result
					}

					// Process the result 
					oResult.Description = dr.GetString("aName");
					// The text is built in this order: name, notes, Custom0, then Custom1 to
					// Custom9, separated by single spaces. Trailing or leading spaces from empty
					// fields are removed by Trim before ranking.
					SB.Append(oResult.Description);
					SB.Append(" ");
					SB.Append(dr.GetString("aNotes"));
					SB.Append(" ");

					SB.Append(dr.GetString("aCustom0"));
					SB.Append(" ");
					SB.Append(dr.GetString("aCustom1"));
					SB.Append(" ");
					SB.Append(dr.GetString("aCustom2"));
					SB.Append(" ");
					SB.Append(dr.GetString("aCustom3"));
					SB.Append(" ");
					SB.Append(dr.GetString("aCustom4"));
					SB.Append(" ");
					SB.Append(dr.GetString("aCustom5"));
					SB.Append(" ");
					SB.Append(dr.GetString("aCustom6"));
					SB.Append(" ");
					SB.Append(dr.GetString("aCustom7"));
					SB.Append(" ");
					SB.Append(dr.GetString("aCustom8"));
					SB.Append(" ");
					SB.Append(dr.GetString("aCustom9"));


					// The stored dates are converted to local time, matching how DataPortal_Fetch
					// presents them.
					oResult.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
					oResult.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
					oResult.Creator = dr.GetGuid("aCreator");
					oResult.Modifier = dr.GetGuid("aModifier");

				}
				else
				{
					return new SearchResult();
				}	// end if
			}
			finally
			{
				if (dr != null)
				{
					dr.Close();
				}	// end if
			}	// end try

			// Ranking runs after the finally block, so the reader is already closed while the
			// extract is computed.
			ExtractAndRank oER = new ExtractAndRank();
			oER.Process(SB.ToString().Trim(), searchTerms);
			oResult.Extract = oER.Extract;
			oResult.Rank = oER.Ranking;
			oResult.AncestorRootObjectID = ID;
			oResult.AncestorRootObjectType = RootObjectTypes.Contract;

			return oResult;
		}	// end function

		public static Contract NewItem()
		{
			// Creating a contract needs a level above 2. Below that a localized SecurityException
			// is thrown instead of a null being returned.
			if (AyaBizUtils.Right("Object.Contract") > 2)
			{
				return new Contract();
			}
			else
			{
				throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.Contract")));
			}	// end if
		}	// end function

		public static Contract GetItem(Guid _ID)
		{
			return GetItemMRU(_ID, true);
		}	// end function

		public static Contract GetItemNoMRU(Guid _ID)
		{
			return GetItemMRU(_ID, false);
		}	// end function

		public static Contract GetItemMRU(Guid _ID, bool TrackMRU)
		{
			// The NewObjectGuid marker returns a fresh, unsaved contract. That branch is checked
			// by NewItem's stricter level, not by the fetch level below.
			if (_ID == AyaBizUtils.NewObjectGuid)
			{
				return NewItem();
			}	// end if
			if (AyaBizUtils.Right("Object.Contract") > 1)
			{
				// TrackMRU travels in the Criteria to DataPortal_Fetch, which decides there
				// whether to add the contract to the MRU list.
				return (Contract)DataPortal.Fetch(new Criteria(_ID, TrackMRU));
			}
			else
			{
				throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Contract")));
			}	// end if
		}	// end function

		public static void DeleteItem(Guid _ID)
		{
			if (AyaBizUtils.Right("Object.Contract") > 3)
			{
				// Deletes by ID without loading the object first. DataPortal_Delete removes the
				// row, its rates, keywords and documents, and its MRU entry.
				DataPortal.Delete(new Criteria(_ID, true));
			}
			else
			{
				throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.Contract")));
			}	// end if
		}	// end function

		public static Guid GetIDFromName(string Name)
		{
			// Looks up the ID through the name column of the contract table; see GuidFetcher for
			// what happens on no match or on duplicate names.
			return GuidFetcher.GetItem("ACONTRACT", "ANAME", Name);
		}	// end function


		#endregion  Factory Methods 

		#region Criteria 

		[Serializable()]
		private class Criteria
		{
			public Guid ID;
			public bool TrackMRU;

			public Criteria(Guid _ID, bool _TrackMRU)
			{
				ID = _ID;
				TrackMRU = _TrackMRU;
			}	// end function
		}	// end class

		#endregion  Criteria 

		#region Data Access 

		protected override void DataPortal_Fetch(object Criteria)
		{
			bReadOnly = false;
			Criteria crit = (Criteria)Criteria;
			SafeDataReader dr = null;
			try
			{
				dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aContract WHERE aID=@ID;", crit.ID);

				// A missing row raises the fetch error through DBUtil instead of leaving a
				// half-filled object.
				if (!dr.Read())
				{
					DBUtil.ThrowFetchError("Contract ID: " + crit.ID.ToString());
				}	// end if


				mID = dr.GetGuid("aID");
				// Dates are converted to local time when loaded; DataPortal_Update converts them
				// back to UTC when writing.
				mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
				mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
				mCreator = dr.GetGuid("aCreator");
				mModifier = dr.GetGuid("aModifier");
				mRegionID = dr.GetGuid("aRegionID");
				mCustom1 = dr.GetString("aCustom1");
				mCustom2 = dr.GetString("aCustom2");
				mCustom3 = dr.GetString("aCustom3");
				mCustom4 = dr.GetString("aCustom4");
				mCustom5 = dr.GetString("aCustom5");
				mCustom6 = dr.GetString("aCustom6");
				mCustom7 = dr.GetString("aCustom7");
				mCustom8 = dr.GetString("aCustom8");
				mCustom9 = dr.GetString("aCustom9");
				mCustom0 = dr.GetString("aCustom0");
				mActive = dr.GetBoolean("AACTIVE");
				mNotes = dr.GetString("aNotes");


				mName = dr.GetString("aName");
				mDiscountParts = dr.GetDecimal("aDiscountParts");
				mContractRatesOnly = dr.GetBoolean("aContractRatesOnly");



				// Each reader is closed before dr is reused for the next query. The finally block
				// closes whichever reader is open when an exception occurs.
				dr.Close();

				dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aContractRate WHERE aContractRate.aContractID=@ID;", crit.ID);
				// The child rates are loaded from their own table, keyed by this contract's ID.
				mContractRates = ContractRates.GetItems(dr);
				dr.Close();

				//Aya 3.2 docs
				dr = DBUtil.GetReaderFromSQLString("SELECT * FROM AASSIGNEDDOC WHERE (aRootObjectID=@ID and aRootObjectType=18);", crit.ID);
				// The assigned documents for this contract are loaded and then saved inside the
				// same transaction as the contract.
				mDocs = AssignedDocs.GetItems(dr, RootObjectTypes.Contract, RootObjectTypes.Contract);
				dr.Close();
			}
			finally
			{
				if (dr != null)
				{
					dr.Close();
				}	// end if
			}	// end try

			// MarkOld comes after all loads so IsNew is false, and a later save updates the row
			// instead of inserting it.
			MarkOld();

			if (crit.TrackMRU && AyaBizUtils.AllowAutomaticMRUOnUpdate)
			{
				AyaBizUtils.MRU.Add(RootObjectTypes.Contract, mID);
			}
			// Set last, so the fields above are assigned directly regardless of rights. A user
			// below level 3 can view the contract, but any setter then throws.
			bReadOnly = AyaBizUtils.Right("Object.Contract") < 3;
		}	// end function




		protected override void DataPortal_Update()
		{
			// Important if not new so is an update then we check to see if it's changed since we loaded it
			if (!IsNew)
			{
				// For an existing record, the stored modification time is compared against the
				// loaded one before anything is written, including a delete.
				DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aContract");
			}

			//If it's deleted, just delete and exit, no other validation makes sense
			if (IsDeleted)
			{
				// A new object marked deleted was never stored, so nothing is written and only its
				// state is reset.
				if (!IsNew)
				{
					DBCommandWrapper commandDel = DBUtil.GetCommandFromSQL("DELETE FROM aContract WHERE aID = @ID;");
					commandDel.AddInParameter("@ID", DbType.Guid, mID);

					DBCommandWrapper commandR = DBUtil.GetCommandFromSQL("DELETE FROM aContractRate WHERE aContractID = @ID;");
					commandR.AddInParameter("@ID", DbType.Guid, mID);

					using (IDbConnection cn = DBUtil.DB.GetConnection())
					{
						cn.Open();
						// The row, its rates, its keywords and its documents are removed together,
						// or not at all if any step fails.
						IDbTransaction t = cn.BeginTransaction();
						try
						{
							DBUtil.DB.ExecuteNonQuery(commandDel, t);
							DBUtil.DB.ExecuteNonQuery(commandR, t);
							DBUtil.RemoveKeywords(t, RootObjectTypes.Contract, mID);
							DBUtil.RemoveDocs(t, RootObjectTypes.Contract, mID);

							t.Commit();
						}
						catch
						{
							t.Rollback();
							throw;
						}
						finally
						{
							cn.Close();
						}	// end try
					}	// end using
				}	// end if
				MarkNew();
				return;
			}	// end if

			// Captured once so that the @Modified value written to the database and the mModified
			// value set after commit are the same moment.
			DateTime dMod = DBUtil.CurrentWorkingDateTime;
			DBCommandWrapper command = null;

			// if it's new  then we do an insert else it's an update 
			if (IsNew)
			{
				// The insert writes CurrentUserID to both the creator and modifier columns.
				command = DBUtil.GetCommandFromSQL("INSERT INTO aContract (aID,  aDiscountParts, aName, AACTIVE, aNotes, aContractRatesOnly, aCreated,aModified,aCreator,aModifier, aRegionID, aCustom1, aCustom2, aCustom3, aCustom4, aCustom5, aCustom6, aCustom7, aCustom8, aCustom9, aCustom0) VALUES (@ID,@DiscountParts, @Name,@Active,@Notes,@ContractRatesOnly,@Created,@Modified,@CurrentUserID,@CurrentUserID, @RegionID, @Custom1,@Custom2,@Custom3,@Custom4,@Custom5,@Custom6,@Custom7,@Custom8,@Custom9,@Custom0)");
			}
			else
			{
				// The update leaves aCreated and aCreator untouched. The @Created parameter is
				// still added below, but this statement does not reference it.
				command = DBUtil.GetCommandFromSQL("UPDATE aContract SET aID=@ID, aDiscountParts=@DiscountParts, aName=@Name, AACTIVE=@Active, aNotes=@Notes, aContractRatesOnly=@ContractRatesOnly, aModifier=@CurrentUserID, aModified=@Modified,aRegionID=@RegionID, aCustom1=@Custom1, aCustom2=@Custom2, aCustom3=@Custom3, aCustom4=@Custom4, aCustom5=@Custom5, aCustom6=@Custom6, aCustom7=@Custom7, aCustom8=@Custom8, aCustom9=@Custom9, aCustom0=@Custom0 WHERE aID=@ID");
			}

			command.AddInParameter("@ID", DbType.Guid, mID);
			command.AddInParameter("@Active", DbType.Boolean, mActive);
			command.AddLargeStringInParameter("@Notes", mNotes);

			command.AddInParameter("@Name", DbType.String, mName);
			command.AddInParameter("@DiscountParts", DbType.Decimal, mDiscountParts);
			command.AddInParameter("@ContractRatesOnly", DbType.Boolean, mContractRatesOnly);
			command.AddInParameter("@RegionID", DbType.Guid, mRegionID);


			command.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
			// The SmartDate DBValue is used so an empty creation date is passed as the database's
			// empty value rather than as a fixed date.
			command.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
			command.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dMod));

			command.AddLargeStringInParameter("@Custom1", mCustom1);
			command.AddLargeStringInParameter("@Custom2", mCustom2);
			command.AddLargeStringInParameter("@Custom3", mCustom3);
			command.AddLargeStringInParameter("@Custom4", mCustom4);
			command.AddLargeStringInParameter("@Custom5", mCustom5);
			command.AddLargeStringInParameter("@Custom6", mCustom6);
			command.AddLargeStringInParameter("@Custom7", mCustom7);
			command.AddLargeStringInParameter("@Custom8", mCustom8);
			command.AddLargeStringInParameter("@Custom9", mCustom9);
			command.AddLargeStringInParameter("@Custom0", mCustom0);




			using (IDbConnection cn = DBUtil.DB.GetConnection())
			{
				cn.Open();
				IDbTransaction t = cn.BeginTransaction();
				try
				{
					DBUtil.DB.ExecuteNonQuery(command, t);
					// The child collections are saved with this contract as their parent on the
					// same transaction, so a failure there rolls back the contract write too.
					mContractRates.Update(this, t);
					mDocs.Update(t);       //Aya3.2

					//Keywords!
					DBUtil.ProcessKeywords(t, mID, RootObjectTypes.Contract, IsNew, AyaBizUtils.Break(false, 
						mNotes
						, mName
						, mCustom1
						, mCustom2
						, mCustom3
						, mCustom4
						, mCustom5
						, mCustom6
						, mCustom7
						, mCustom8
						, mCustom9
						, mCustom0
						)
						);


					// MarkOld runs only after every write above has succeeded; any exception skips
					// it and rolls the transaction back.
					MarkOld();
					t.Commit();
				}
				catch
				{
					t.Rollback();
					throw;
				}
				finally
				{
					cn.Close();
				}	// end try
			}	// end using

			// Updated after the commit, so the next CheckSafeToUpdate compares against the time of
			// this save.
			mModified.Date = dMod;

			// Track it in the MRU
			if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
			{
				AyaBizUtils.MRU.Add(RootObjectTypes.Contract, mID);
			}
		}	// end function

		protected override void DataPortal_Delete(object Criteria)
		{
			Criteria crit = (Criteria)Criteria;
			DBCommandWrapper command = DBUtil.GetCommandFromSQL("DELETE FROM aContract WHERE aID = @ID;");
			command.AddInParameter("@ID", DbType.Guid, crit.ID);

			DBCommandWrapper commandR = DBUtil.GetCommandFromSQL("DELETE FROM aContractRate WHERE aContractID = @ID;");
			commandR.AddInParameter("@ID", DbType.Guid, crit.ID);

			using (IDbConnection cn = DBUtil.DB.GetConnection())
			{
				cn.Open();
				IDbTransaction t = cn.BeginTransaction();
				try
				{
					// The contract row is deleted first and then its rates, all in one
					// transaction, before keywords and documents are removed.
					DBUtil.DB.ExecuteNonQuery(command, t);
					DBUtil.DB.ExecuteNonQuery(commandR, t);

					DBUtil.RemoveKeywords(t, RootObjectTypes.Contract, crit.ID);
					DBUtil.RemoveDocs(t, RootObjectTypes.Contract, crit.ID);

					t.Commit();
				}
				catch
				{
					t.Rollback();
					throw;
				}
				finally
				{
					cn.Close();
				}	// end try
			}	// end using

			// since it's no longer in the database remove it from the MRU
			AyaBizUtils.MRU.Remove(RootObjectTypes.Contract, crit.ID);
		}	// end function

		#endregion Data Access 

		#region RulesOverride 

		public override bool IsValid
		{
			get
			{
				// The contract is valid only when its own rules and both child collections are
				// valid, so a broken rate rule blocks the save.
				return base.IsValid && mContractRates.IsValid && mDocs.IsValid;
			}
		}	// end function


		public override bool IsDirty
		{
			get
			{
				// Any change in a rate or a document makes the whole contract dirty, so a save
				// still runs when only a child was edited.
				return base.IsDirty || mContractRates.IsDirty || mDocs.IsDirty;
			}
		}	// end function

		#endregion RulesOverride 
	}// end class
}	// end namespace
