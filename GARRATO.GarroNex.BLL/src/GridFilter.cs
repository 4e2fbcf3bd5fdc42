/*
 * Loads, edits, saves and deletes one saved grid filter row in the aGridFilter table through the
 * CSLA data portal. The static factories check the current user's right level on
 * "Object.GridFilter" and then call DataPortal, which runs DataPortal_Fetch, DataPortal_Update or
 * DataPortal_Delete. Every property setter first checks the shared bReadOnly flag, then updates
 * broken rules and marks the object dirty. Fetch clears that flag so it can load values through
 * the setters, then sets it again from the right level. Update writes a single timestamp to the
 * database and also keeps it in memory as the modified date.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Text;

namespace GARRATO.GarroNex.BLL
{
[Serializable()]
public class GridFilter : BusinessBase
{
	/// <summary>
	/// Every setter throws through ThrowSetError while this is true. It starts false so the
	/// constructor can use the setters, and DataPortal_Fetch sets it when the right level is below
	/// 3.
	/// </summary>
	private bool bReadOnly = false;
	//*Database Columns*****************************************************
	//(Same list as in Save():
	//new/update,delete, and get from safe reader)
	private Guid mID;
    private SmartDate mCreated;
	private SmartDate mModified;
	private Guid mCreator;
    private Guid mModifier;
	private String mGridKey;
	private String mName = "";
	private String mFilterXML;
	private Guid mOnlyUserID = Guid.Empty;
	private Guid mOnlySecurityGroupID = Guid.Empty;
	//*End Database Column List*************************************
	private GridFilter()
	{
		//Constructor
		mID = Guid.NewGuid();
        // Created is stamped when the object is built. Modified stays an empty SmartDate until
        // DataPortal_Update copies in its write time.
        mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
        mModified = new SmartDate();
        mCreator = Guid.Empty;
        mModifier = Guid.Empty;
		// These go through the setters so that rules are asserted. GridKey and FilterXML start
		// null, so setting them to empty breaks their required rules and a new object begins
		// invalid. mName already holds an empty string, so the Name assignment changes nothing and
		// asserts no rule.
		GridKey = "";
		Name = "";
		FilterXML = "";
	}
	//**********************************************************************
	#region "Properties and Methods"

	public Guid ID
	{
		get
		{
			return mID;
		}
	}
    
    public string Created
    {
        get { return mCreated.ToString(); }
    }

	public string Modified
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
			}
			// Rules are re-checked only when the value changes. A null value is stored first, and
			// then value.Length throws.
			if (mName != value)
			{
				mName = value;
				//*FIELD REQUIREMENTS*
				BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,GridFilter.Label.Name", "Name", value.Length == 0);
				BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,GridFilter.Label.Name", "Name", value.Length > 255);
				MarkDirty();
			}
		}
	}

	public string GridKey
	{
		get
		{
			return mGridKey;
		}
		set
		{
			if (bReadOnly)
			{
				ThrowSetError();
				return;
			}
			if (mGridKey != value)
			{
				mGridKey = value;
				//*FIELD REQUIREMENTS*
				BrokenRules.Assert("GridKeyRequired", "Error.Object.RequiredFieldEmpty,GridFilter.Label.GridKey", "GridKey", value.Length == 0);
				BrokenRules.Assert("GridKeyLength", "Error.Object.FieldLengthExceeded255,GridFilter.Label.GridKey", "GridKey", value.Length > 255);
				MarkDirty();
			}
		}
	}

	public string FilterXML
	{
		get
		{
			return mFilterXML;
		}

		set
		{
			if (bReadOnly)
			{
				ThrowSetError();
				return;
			}
			// The check compares against the stored, scrubbed text, but the required rule tests
			// the raw value. Scrubbing reads mGridKey, so GridKey must be set before FilterXML, as
			// both the constructor and Fetch do.
			if (mFilterXML != value)
			{
				//scrub out Contact* fields (if any included from cascade delete) as they're pos. invalid going forward
				
				mFilterXML = UIUserGridLastView.ScrubOutContactFieldsFromViewXML(value, mGridKey);
				//*FIELD REQUIREMENTS*
				BrokenRules.Assert("FilterXMLRequired", "Error.Object.RequiredFieldEmpty,GridFilter.Label.FilterXML", "FilterXML", value.Length == 0);
				MarkDirty();
			}
		}
	}

	/// <summary>
	/// ID of the user this filter is for -empty guid for none
	/// </summary>
	/// <value></value>
	/// <returns></returns>
	/// <remarks>p2.7.2</remarks>
	public Guid OnlyUserID
	{
		get
		{
			return mOnlyUserID;
		}
		set
		{
			if (bReadOnly)
			{
				ThrowSetError();
				return;
			}
			// No rules apply here, and Guid.Empty is an accepted value.
			if (mOnlyUserID.Equals(value) == false)
			{
				mOnlyUserID = value;
				MarkDirty();
			}
		}
	}

	/// <summary>
	/// ID of the security group this filter is for -empty guid for none
	/// </summary>
	/// <value></value>
	/// <returns></returns>
	/// <remarks>p2.7.2</remarks>
	public Guid OnlySecurityGroupID
	{
		get
		{
			return mOnlySecurityGroupID;
		}
		set
		{
			if (bReadOnly)
			{
				ThrowSetError();
				return;
			}
			if (mOnlySecurityGroupID.Equals(value) == false)
			{
				mOnlySecurityGroupID = value;
				MarkDirty();
			}
		}
	}





	//***********END TYPE SPECIFIC BLOCK*****************************
	private void ThrowSetError()
	{
		throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.GridFilter")));
	}

	public override string ToString()
	{
		return "GridFilter" + mID.ToString() + " - " + mName;
	}

	public override bool Equals(object obj)
	{
		if (obj == null || GetType() != obj.GetType())
			return false;
		// Equality depends only on ID, and GetHashCode hashes the same prefix plus ID, so equal
		// objects give equal hashes.
		return ((GridFilter) obj).ID.Equals(ID);
	}

	public override int GetHashCode()
	{
		return ("GridFilter" + mID.ToString()).GetHashCode();
	}

	[Serializable()]
	private class Criteria
	{
		public Guid ID;
		public Criteria(Guid _ID)
		{
			ID = _ID;
		}
	}
	#endregion
	//****************************************************************
	//*****************SHARED/STATIC FACTORY METHODS******************
	//*****************************************************************
	/// <summary>
	/// Recognized GridKey
	/// </summary>
	/// <remarks>
	/// </remarks>
	static public Guid NoFilterID
	{
	//no filter
		get
		{
			// The Guid is parsed from a fixed literal on each call, so every call returns an equal
			// value. Compare it with Equals or ==.
			return new Guid("{096EDE37-4651-4d0a-97FD-65FA9EE26476}");
		}
	}
	/// <summary>
	/// Recognized GridKey
	/// </summary>
	/// <remarks>
	/// </remarks>
	static public Guid UnsavedFilterID
	{
		get
		{
			return new Guid("{8B32724D-F024-4648-998B-357A8A0B43DC}");
		}
	}

	/// <summary>
	/// No right check applies here. The object is new, and bReadOnly is false until a fetch.
	/// </summary>
	public static GridFilter NewItem()
	{
		return new GridFilter();
	}

	/// <summary>
	/// Fetch from database, used to intantiate and object and fill it with properties from the database
	/// </summary>
	/// <param name="ID">Guid of search object</param>
	/// <returns>Single instance of object</returns>
	/// <remarks>
	/// </remarks>
	public static GridFilter GetItem(Guid ID)
	{
		//Check that current user has right to do this and throw exception if not
		if (AyaBizUtils.Right("Object.GridFilter") > 1)
		{
			return (GridFilter) DataPortal.Fetch(new Criteria(ID));
		} else
		{
			throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.GridFilter")));
		}
	}

	/// <summary>
	/// Delete, instantiate if not already there then delete GUARANTEED NON EXISTENT
	/// IF THAT WAS THE GOAL TO BEGIN WITH
	/// </summary>
	/// <param name="_ID">Guid of object to be deleted</param>
	/// <returns>N/C</returns>
	/// <remarks>
	/// </remarks>
	public static void DeleteItem(Guid _ID)
	{
		if (AyaBizUtils.Right("Object.GridFilter") > 3)
		{
			DataPortal.Delete(new Criteria(_ID));
		} else
		{
			throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.GridFilter")));
		}
	}

	//******************CSLA DATA PORTAL METHODS************
	//*******************************************************

	protected override void DataPortal_Fetch(object Criteria)
	{
		// This must be cleared before the setters below run, or they would throw for a read-only
		// object being reloaded.
		bReadOnly = false;
		Criteria crit = (Criteria) Criteria;
		SafeDataReader dr = null;
		try
		{
			DBCommandWrapper selectCommand = DBUtil.DB.GetSqlStringCommandWrapper("SELECT * from aGridFilter WHERE (aGridFilter.aID=@ID)");
			selectCommand.AddInParameter("@ID", DbType.Guid, crit.ID);
			dr = new SafeDataReader(DBUtil.DB.ExecuteReader(selectCommand));
			// When no row matches, nothing loads. The object keeps its constructor values,
			// including a new random ID, and is still marked old below.
			if (dr.Read())
			{
				mID = crit.ID;
                // Dates are stored in UTC and converted to local time here. Update converts them
                // back with ToUTC.
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
				mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");
				// Loading through the setters re-runs the field rules and marks the object dirty.
				// MarkOld at the end then clears the dirty state.
				Name = dr.GetString("aName");
				GridKey = dr.GetString("aGridKey");
				FilterXML = dr.GetString("aFilterXML");
				//*****************p2.7.2 ADDITIONS**********************
				mOnlyUserID = dr.GetGuid("aOnlyUserID");
				mOnlySecurityGroupID = dr.GetGuid("aOnlySecurityGroupID");
				//*****************************************************
			}
		} finally
		{
			if (dr != null)
				dr.Close();
		}
		// MarkOld happens before the right check, so even a read-only object counts as saved and
		// unchanged.
		MarkOld();
		bReadOnly = AyaBizUtils.Right("Object.GridFilter") < 3;
	}

	protected override void DataPortal_Update()
	{
		if (IsNew == false)
		{
			// An existing row is checked against the last known modified date before anything is
			// written. A new row has no stored copy, so it skips the check.
			DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aGridFilter");
		}
		DBCommandWrapper updateCommand = null;
		//============================================================
		if (IsDeleted)
		{
			//Is it new?
			if (! IsNew)
			{
				DBCommandWrapper deleteCommand = DBUtil.GetCommandFromSQL("DELETE FROM aGridFilter WHERE aID=@ID");
				deleteCommand.AddInParameter("@ID", DbType.Guid, mID);
				using (IDbConnection connection = DBUtil.DB.GetConnection())
				{
					connection.Open();
					IDbTransaction transaction = connection.BeginTransaction();
					try
					{
						DBUtil.DB.ExecuteNonQuery(deleteCommand, transaction);
						transaction.Commit();
					} catch
					{
						transaction.Rollback();
						throw;
					} finally
					{
						connection.Close();
					}
				}
			}
			MarkNew();
			return;
		}
		//=========================================================

		DateTime dtNOTUSEDAtimeOfChange = DBUtil.CurrentWorkingDateTime;

		if (IsNew)
		{
			// An insert sets both creator and modifier to the current user. The update below
			// changes only the modifier and modified date, so created stays unchanged.
			updateCommand = DBUtil.GetCommandFromSQL("INSERT INTO aGridFilter (aID, aGridKey, aName, aFilterXML, aOnlyUserID, aOnlySecurityGroupID, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@GridKey,@Name, @FilterXML,@OnlyUserID,@OnlySecurityGroupID, @Created,@Modified,@CurrentUserID, @CurrentUserID)");
		} else
		{
			updateCommand = DBUtil.GetCommandFromSQL("UPDATE aGridFilter SET aGridKey=@GridKey, aName=@Name, aFilterXML=@FilterXML, aOnlyUserID=@OnlyUserID, aOnlySecurityGroupID=@OnlySecurityGroupID, aModifier=@CurrentUserID, aModified=@Modified WHERE aGridFilter.aID=@ID ");
		}
		updateCommand.AddInParameter("@ID", DbType.Guid, mID);
		updateCommand.AddInParameter("@GridKey", DbType.String, mGridKey);
		updateCommand.AddInParameter("@Name", DbType.String, mName);
		updateCommand.AddInParameter("@FilterXML", DbType.String, mFilterXML);
		updateCommand.AddInParameter("@OnlyUserID", DbType.Guid, mOnlyUserID);
		updateCommand.AddInParameter("@OnlySecurityGroupID", DbType.Guid, mOnlySecurityGroupID);
		updateCommand.AddInParameter("@CurrentUserID", DbType.Guid, this.CurrentUserID);
        updateCommand.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
        updateCommand.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNOTUSEDAtimeOfChange));
		using (IDbConnection connection = DBUtil.DB.GetConnection())
		{
			connection.Open();
			IDbTransaction transaction = connection.BeginTransaction();
			try
			{
				DBUtil.DB.ExecuteNonQuery(updateCommand, transaction);
				// If the command throws, MarkOld is skipped, the transaction rolls back and the
				// exception propagates, so the object stays in its earlier state.
				MarkOld();
				transaction.Commit();
			} catch
			{
				transaction.Rollback();
				throw;
			} finally
			{
				connection.Close();
			}
		// This runs only after a commit succeeds, because a failed command rethrows before
		// reaching it.
		mModified.Date = dtNOTUSEDAtimeOfChange;
		}
    }

	protected override void DataPortal_Delete(Object Criteria)
	{
		Criteria crit = (Criteria) Criteria;
		// Deletion works on the ID alone without loading the object. An ID with no row affects
		// nothing, and the shown code raises no error for it.
		DBCommandWrapper cmdDelete = DBUtil.GetCommandFromSQL("DELETE FROM aGridFilter WHERE aID = @ID;");
		cmdDelete.AddInParameter("@ID", DbType.Guid, crit.ID);
		using (IDbConnection connection = DBUtil.DB.GetConnection())
		{
			connection.Open();
			IDbTransaction transaction = connection.BeginTransaction();
			try
			{
				DBUtil.DB.ExecuteNonQuery(cmdDelete, transaction);
				transaction.Commit();
			} catch
			{
				transaction.Rollback();
				throw;
			} finally
			{
				connection.Close();
			}
		}
	}
}





}
