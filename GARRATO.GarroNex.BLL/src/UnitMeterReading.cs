using System;
using System.Linq;
using System.Data;
using System.Security;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// UnitMeterReading object.
    /// </summary>
    [Serializable()]
    public class UnitMeterReading : BusinessBase
    {
        #region Fetch and Factory and Ctor

        private bool bReadOnly;
        private UnitMeterReading()
        { /* require use of factory methods */
            bReadOnly = false;
            mID = System.Guid.NewGuid();
            mMeterDate = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = System.Guid.Empty;
            mModifier = System.Guid.Empty;
        }

        //------------------------------------------------------------
        public static UnitMeterReading NewItem()
        {
            if (AyaBizUtils.Right("Object.UnitMeterReading") > 2)
            {
                return new UnitMeterReading();
            }
            else
            {
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.UnitMeterReading")));
            }
        }

        /// <summary>
        /// Factory method. Loads a <see cref="UnitMeterReading" /> object, based on given parameters.
        /// </summary>
        /// <param name="_ID">The ID parameter of the UnitMeterReading to fetch.</param>
        /// <returns>A reference to the fetched <see cref="UnitMeterReading" />.</returns>
        //------------------------------------------------------------
        public static UnitMeterReading GetItem(System.Guid _ID)
        {
            if (AyaBizUtils.Right("Object.UnitMeterReading") > 1)
            {
                return (UnitMeterReading)DataPortal.Fetch(new Criteria(_ID));
            }
            else
            {
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.UnitMeterReading")));
            }
        }
        //------------------------------------------------------------
        public static void DeleteItem(System.Guid _ID)
        {
            if (AyaBizUtils.Right("Object.UnitMeterReading") > 3)
            {
                DataPortal.Delete(new Criteria(_ID));
            }
            else
            {
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.UnitMeterReading")));
            }
        }


        //------------------------------------------------------------
        protected override void DataPortal_Fetch(Object Criteria)
        {
            //set the default value...sets to true if the current user doesn't have the right to edit
            //THIS VALUE WILL NOT BE OVERRIDE if the _current_ user's right changes between new and update!
            //which is actually rather desirable imo.
            this.bReadOnly = false;
            Criteria crit = (Criteria)Criteria;
            using (SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aUnitMeterReading WHERE aID=@ID;", crit.ID))
            {
                if (!dr.Read())
                    DBUtil.ThrowFetchError("UnitMeterReading ID: " + crit.ID.ToString());

                mID = dr.GetGuid("aID");
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");
                
                mDescription = dr.GetString("aDescription");
                mMeter = dr.GetInt64("aMeter");
                mMeterDate = DBUtil.ToLocal(dr.GetSmartDate("aMeterDate"));
                
                UnitID = dr.GetGuid("aUnitID");
                mWorkorderItemID = dr.GetGuid("aWorkorderItemID");

            }
            MarkOld();

            //TIP: Check user right to edit status and mark object read only if they don't have rights
            //need rights for edit and above to edit this object
            //Can't do this in factory get method because the current user can change while this business object stays resident in memory on server...
            // and in the Criteria to test in DataPortal_Create too because only the DataPortal_Fetch actually gets the object state
            bReadOnly = (AyaBizUtils.Right("Object.UnitMeterReading") < 3);
        }

        //------------------------------------------------------------
        protected override void DataPortal_Update()
        {
            if (!IsNew)//<<<NOT allowed to change unique ID when updating!
            {
                //Optimistic concurrency check, lets see if the record is still there and not updated
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aUnitMeterReading");
            }

            if (base.IsDeleted)
            {
                if (!IsNew)
                {
                    DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aUnitMeterReading WHERE aID = @ID;");
                    cmd.AddInParameter("@ID", DbType.Guid, mID);//<<<---- should be ID of obj we're deleting!!!!

                    using (IDbConnection cn = DBUtil.DB.GetConnection())
                    {
                        cn.Open();
                        IDbTransaction tr = cn.BeginTransaction();
                        try
                        {
                            DBUtil.DB.ExecuteNonQuery(cmd, tr);
                            //remove all object tags
                            DBUtil.RemoveKeywords(tr, RootObjectTypes.UnitMeterReading, mID);
                            tr.Commit();
                        }
                        catch
                        {
                            tr.Rollback();
                            throw;
                        }
                        finally
                        {
                            cn.Close();
                        }
                    }
                }
                MarkNew();
                return;
            }

            System.DateTime dtNow = DBUtil.CurrentWorkingDateTime;

            DBCommandWrapper cmdUpdate = null;
            if (IsNew)
            {
                cmdUpdate = DBUtil.GetCommandFromSQL("INSERT INTO aUnitMeterReading (aDescription, aID, aMeter, aMeterDate, aUnitID, aWorkorderItemID, aCreated,aModified,aCreator, aModifier) VALUES (@Description,@ID,@Meter,@MeterDate, @UnitID,@WorkorderItemID,@Created,@Modified,@CurrentUserID, @CurrentUserID)");
            }
            else
            {
                cmdUpdate = DBUtil.GetCommandFromSQL("UPDATE aUnitMeterReading SET aDescription=@Description, aID=@ID, aMeter=@Meter, aMeterDate=@MeterDate, aUnitID=@UnitID, aWorkorderItemID=@WorkorderItemID, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }
            cmdUpdate.AddInParameter("@ID", DbType.Guid, mID);
            cmdUpdate.AddInParameter("@Description", DbType.String, mDescription);
            cmdUpdate.AddInParameter("@Meter", DbType.Int64, mMeter);
            cmdUpdate.AddInParameter("@MeterDate", DbType.DateTime, DBUtil.ToUTC(mMeterDate).DBValue);
            cmdUpdate.AddInParameter("@UnitID", DbType.Guid, mUnitID);
            cmdUpdate.AddInParameter("@WorkorderItemID", DbType.Guid, mWorkorderItemID);
            cmdUpdate.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            cmdUpdate.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
            cmdUpdate.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNow));

            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cmdUpdate, tr);

                    //Update client server tag table if needed
                    DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.UnitMeterReading, IsNew, AyaBizUtils.Break(false, mDescription ));


                    MarkOld();
                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    throw;
                }
                finally
                {
                    cn.Close();
                }


                //Now mark as edited
                mModified.Date = dtNow;
            }
        }

        //------------------------------------------------------------
        protected override void DataPortal_Delete(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            
            //verify exists isn't needed because just deleting and we don't care you know, lol
            
            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aUnitMeterReading WHERE aID = @ID;");
            cmd.AddInParameter("@ID", System.Data.DbType.Guid, crit.ID);
            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);
                    //remove all object tags
                    DBUtil.RemoveKeywords(tr, RootObjectTypes.UnitMeterReading, crit.ID);
                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    throw;
                }
                finally
                {
                    cn.Close();
                }
            }
        }

        //------------------------------------------------------------
        [Serializable()]
        private class Criteria
        {
            public System.Guid ID;
            public Criteria(System.Guid _ID)
            {
                ID = _ID;
            }
        }
        #endregion

        #region Common

        private System.Guid mID;
        public System.Guid ID
        {
            get { return mID; }
        }

        private SmartDate mCreated;
        public string Created
        {
            get { return mCreated.ToString(); }
        }

        private SmartDate mModified;
        public string Modified
        {
            get { return mModified.ToString(); }
        }

        private System.Guid mCreator;
        public System.Guid Creator
        {
            get { return mCreator; }
        }

        private System.Guid mModifier;
        public System.Guid Modifier
        {
            get { return mModifier; }
        }

        private string mDescription = "";
        public string Description
        {
            get { return mDescription; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mDescription != value)
                {
                    mDescription = value;
                    MarkDirty();//<<<<<<<<<<<<<<<<<<<<<<
                }
            }
        }

        private long mMeter;
        public long Meter
        {
            get { return mMeter; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mMeter != value)
                {
                    mMeter = value;
                    MarkDirty();//<<<<<<<<<<<<<<<<<<<<<<
                }
            }
        }

        private SmartDate mMeterDate;
        public object MeterDate
        {
            get { return mMeterDate.DBValue; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (!AyaBizUtils.SmartDateEquals(mMeterDate, value))
                {
                    mMeterDate.DBValue = value;
                    MarkDirty();//<<<<<<<<<<<<<<<<<<<<<<
                }
            }
        }

        private System.Guid mUnitID;
        public System.Guid UnitID
        {
            get { return mUnitID; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mUnitID != value)
                {
                    mUnitID = value;

                    //BROKENRULE: Check for empty UnitID
                    BrokenRules.Assert("UnitRequired", "Error.Object.RequiredFieldEmpty,MeterReading.Label.UnitID", "UnitID", (value == System.Guid.Empty));

                    MarkDirty();//<<<<<<<<<<<<<<<<<<<<<<
                }
            }
        }

        private System.Guid mWorkorderItemID;
        public System.Guid WorkorderItemID
        {
            get { return mWorkorderItemID; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mWorkorderItemID != value)
                {
                    mWorkorderItemID = value;
                    MarkDirty();//<<<<<<<<<<<<<<<<<<<<<<
                }
            }
        }


        //------------------------------------------------------------
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.UnitMeterReading")));
        }

        //Overrides and implementation------------------------------------------------------------
        public override string ToString()
        {
            return "UnitMeterReading" + mID.ToString();
        }

        //------------------------------------------------------------
        public override bool Equals(object obj)
        {
            //obj can't be null, getType will err
            if (obj == null)
                return false;
            //obj must be of same type
            if (this.GetType() != obj.GetType())
                return false;
            //now cast it for real and test all props
            UnitMeterReading T = (UnitMeterReading)obj;
            //Testing primary key should be enough for object equality
            return mID == T.mID;
        }

        //------------------------------------------------------------
        public override int GetHashCode()
        {
            return ("UnitMeterReading" + mID.ToString()).GetHashCode();
        }
        //------------------------------------------------------------
        //------------------------------------------------------------
        public static SearchResult GetSearchResult(System.Guid ID, string[] searchTerms)
        {
            //SearchResult will have .Empty true if nothing found or no read rights
            SearchResult sr = new SearchResult();
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            using (SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT aCreated, aModified, aCreator, aModifier, aDescription,  aUnitID, aWorkorderItemID FROM aUnitMeterReading WHERE (aID = @ID)",
                ID))
            {
                if (dr.Read())
                {
                    sr.Description = LocalizedTextTable.GetLocalizedTextDirect("O.UnitMeterReading");
                    //Build the working string that we extract from
                    //put the more important stuff first so it gets a higher rank
                    sb.Append(dr.GetString("aDescription"));
                    sr.AncestorRootObjectID = dr.GetGuid("aUnitID");
                    sr.AncestorRootObjectType = RootObjectTypes.Unit;
                    sr.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                    sr.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                    sr.Creator = dr.GetGuid("aCreator");
                    sr.Modifier = dr.GetGuid("aModifier");
                }
                else
                {
                    return sr;
                }
            }
            //if you are over unit's boundaries you can't get to the item
            UnitPickList upl = UnitPickList.GetListOfOneSpecificUnit(sr.AncestorRootObjectID);
            if (upl.Count > 0)
            {
                if (!AyaBizUtils.InYourRegion(ObjectRegionIDFetcher.ObjectRegion(new TypeAndID(RootObjectTypes.Client, upl[0].ClientID))))
                {
                    return new SearchResult();
                }
            }

            //if it's not in our region or you're not allowed to see units then it doesn't count as a match 
            if (AyaBizUtils.Right("Object.Unit") < 2)
            {
                return new SearchResult();
            }


            ExtractAndRank ear = new ExtractAndRank();
            ear.Process(sb.ToString().Trim(), searchTerms);
            sr.Extract = ear.Extract;
            sr.Rank = ear.Ranking;
            //Return it...
            return sr;
        }





        #endregion

    }//eoc
} //eons
