/*
 * Finds the region ID of an object given by its type and ID, and returns it as a Guid through the
 * CSLA data portal. ObjectRegion wraps the pair in Criteria, and the portal runs DataPortal_Fetch
 * on a new instance. The answer is then read from mRegionID. Types whose own table has aRegionID
 * are looked up directly. Service requests and workorder objects take their client's region,
 * schedule markers use their source when it is regional, and service banks recurse into the object
 * they come from or apply to. Unknown types fall back to Region.DefaultRegionID, as do missing
 * rows in the reader-based cases.
 */
using System;
using CSLA;
using CSLA.Data;
using System.Data;
using System.ComponentModel;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Read only factory
    /// Returns ID of the Region of any RootObject type about which GarroNex is concerned
    /// </summary>
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    public class ObjectRegionIDFetcher : ReadOnlyBase
    {
        #region Business Methods


        /// <summary>
        /// Set by DataPortal_Fetch on the instance the portal creates; ObjectRegion returns only
        /// this value.
        /// </summary>
        private Guid mRegionID;

        #endregion //Business Methods


        #region Factory Methods

        /// <summary>
        /// Private, so instances come from the data portal, which also runs the fetch.
        /// </summary>
        private ObjectRegionIDFetcher() { }
        public static Guid ObjectRegion(TypeAndID TheObject)
        {
            // The portal creates an instance and calls DataPortal_Fetch with this criteria. The
            // returned object is cast back only to read its region.
            return ((ObjectRegionIDFetcher)DataPortal.Fetch(new Criteria(TheObject))).mRegionID;
        }

        #endregion //Factory Methods


        #region DataPortal Hooks







        protected override void DataPortal_Fetch(Object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            // Holds a table name, not a full statement. The ten simple cases set it and break to
            // the shared query at the end, while every other case returns on its own.
            string sSQL = "";
            switch (crit.TheObject.RootObjectType)
            {
                case RootObjectTypes.Client:
                    sSQL = "aClient";
                    break;
                case RootObjectTypes.Contract:
                    sSQL = "aContract";
                    break;
                case RootObjectTypes.HeadOffice:
                    sSQL = "aHeadOffice";
                    break;
                case RootObjectTypes.User:
                    sSQL = "aUser";
                    break;
                case RootObjectTypes.DispatchZone:
                    sSQL = "aDispatchZone";
                    break;
                case RootObjectTypes.LoanItem:
                    sSQL = "aLoanItem";
                    break;
                case RootObjectTypes.Project:
                    sSQL = "aProject";
                    break;
                case RootObjectTypes.Rate:
                    sSQL = "aRate";
                    break;
                case RootObjectTypes.Report:
                    sSQL = "aReport";
                    break;
                case RootObjectTypes.PartWarehouse:
                    sSQL = "aPartWarehouse";
                    break;
                case RootObjectTypes.ClientServiceRequest:
                    {
                        //Find client to get to the region
                        this.mRegionID = DBUtil.ToGuid((DBUtil.GetScalarFromSQLString("SELECT aClient.aRegionID from aClientServiceRequest LEFT OUTER JOIN ACLIENT ON (ACLIENTSERVICEREQUEST.ACLIENTID = ACLIENT.AID)  WHERE aClientServiceRequest.aID=@ID ", crit.TheObject.ID)));
                        // A service request holds no region of its own, so the join reaches its
                        // client's aRegionID.
                        return;
                    }
                case RootObjectTypes.ScheduleMarker:
                    {
                        // Of the selected columns, only the source ID and the source type are read
                        // below.
                        using (SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT aSourceID, aScheduleMarkerSourceType, aCreated, aModified, aCreator, aModifier, aName, aNotes FROM aScheduleMarker WHERE (aID = @ID)", crit.TheObject.ID))
                        {
                        // No marker with this ID, so the default region is used.
                        if (!dr.Read())
                        {
                            this.mRegionID = Region.DefaultRegionID;
                            return;
                        }

                        // For a regional marker, aSourceID is taken as the region ID; every other
                        // source type gets the default region.
                        if (dr.GetInt16("aScheduleMarkerSourceType") == (int)ScheduleMarkerSourceTypes.Regional)
                        {
                            this.mRegionID = dr.GetGuid("aSourceID");
                            return;
                        }
                        else
                        {
                            this.mRegionID = Region.DefaultRegionID;
                            return;
                        }
                        }
                    }
                case RootObjectTypes.ServiceBank:
                    {
                        // The bank's source object is preferred. When it is empty, the object the
                        // bank applies to is used instead.
                        SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT aSourceRootObjectID,  aSourceRootObjectType, AAPPLIESTOROOTOBJECTID,  AAPPLIESTOROOTOBJECTTYPE FROM aServiceBank WHERE (aID = @ID)", crit.TheObject.ID);
                        if (!dr.Read())
                        {
                            dr.Close();
                            this.mRegionID = Region.DefaultRegionID;
                            return;
                        }

                        Guid ParentObject = dr.GetGuid("aSourceRootObjectID");
                        RootObjectTypes ParentObjectType = RootObjectTypes.Nothing;
                        // Example: with an empty source ID and an applies-to Client with ID C, the
                        // recursion below looks up (Client, C) and returns that client's
                        // aRegionID.
                        if (ParentObject == Guid.Empty)
                        {
                            ParentObject = (Guid)dr.GetGuid("AAPPLIESTOROOTOBJECTID");
                            ParentObjectType = (RootObjectTypes)dr.GetInt16("AAPPLIESTOROOTOBJECTTYPE");
                        }
                        else
                        {
                            ParentObjectType = (RootObjectTypes)dr.GetInt16("aSourceRootObjectType");
                        }

                        // The reader is closed before recursing, so the nested lookup does not
                        // open its query while this one is still open.
                        dr.Close();
                        // Recursion runs a full portal fetch for the parent, so that type's own
                        // rule decides the region, including the default branch.
                        this.mRegionID = ObjectRegionIDFetcher.ObjectRegion(new TypeAndID(ParentObjectType, ParentObject));
                        return;
                    }
                // Every workorder-related type is resolved through the workorder that owns it.
                case RootObjectTypes.Workorder:
                case RootObjectTypes.WorkorderItem:
                case RootObjectTypes.WorkorderItemScheduledUser:
                case RootObjectTypes.WorkorderItemOutsideService:
                case RootObjectTypes.WorkorderItemPart:
                case RootObjectTypes.WorkorderItemLabor:
                case RootObjectTypes.WorkorderItemTravel:
                case RootObjectTypes.WorkorderItemMiscExpense:
                case RootObjectTypes.WorkorderItemPartRequest:
                case RootObjectTypes.WorkorderItemLoan:
                case RootObjectTypes.WorkorderQuote:
                case RootObjectTypes.WorkorderService:
                case RootObjectTypes.WorkorderPreventiveMaintenance:
                    {
                        // Maps the child object to its owning workorder ID, which keys the next
                        // query.
                        Guid WO = WorkorderIDFetcher.GetWorkorderByRelative(crit.TheObject.RootObjectType, crit.TheObject.ID);

                        // The workorder's region is its client's region, reached by joining on
                        // aClientID.
                        using (SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT aClient.aRegionID AS ACLIENTREGION FROM aWorkorder  LEFT OUTER JOIN aClient ON aWorkorder.aClientID = aClient.aID WHERE (aWorkorder.aID = @ID)", WO))
                        {
                        // No workorder row, so the default region is used.
                        if (!dr.Read())
                        {
                            this.mRegionID = Region.DefaultRegionID;
                            return;
                        }

                        this.mRegionID = dr.GetGuid("ACLIENTREGION");
                        return;
                        }
                    }
                // Any type not listed, including Nothing, gets the default region without a query.
                default:
                    this.mRegionID = Region.DefaultRegionID;
                    return;
            }

            // Example: Contract sets sSQL to "aContract", which gives SELECT aRegionID FROM
            // aContract WHERE (aID = @ID). The table name comes only from the fixed strings above,
            // and the ID goes in as a parameter.
            mRegionID = DBUtil.ToGuid(
                    DBUtil.GetScalarFromSQLString("SELECT aRegionID FROM " + sSQL + " WHERE (aID = @ID)", crit.TheObject.ID)
                );

        }




        #endregion


        #region Criteria

        /// <summary>
        /// Serializable so the data portal can carry it when it runs remotely.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public TypeAndID TheObject;
            public Criteria(TypeAndID _TheObject)
            {
                TheObject = _TheObject;
            }
        }
        #endregion
    }
}
