/*
 * Finds the client IDs related to an object given by its type and ID; Client is the only related
 * type accepted. GetRelatedObjectID rejects any other target type, then sends a Criteria through
 * DataPortal.Fetch to DataPortal_Fetch. That method picks one SQL query for the source object's
 * type, binds the source ID to @ID and collects the first column of each row into mIDList, which
 * the factory returns. A Client source returns its own ID without a query, and a source type with
 * no case gives an empty list.
 */
using System;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;
using System.Data;
using System.ComponentModel;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Returns a list of IDs of all objects of type requeted related to another specified object 
    /// uses: GenProcessClientNotification / Bizrules|UnitObject / Rules|BusinessRules.TriggerValidationForRelatedObjects / ?? All will get notified if anything changes from this source and they will decide if they need to act on that change     
    /// </summary>
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class RelatedObjectIDFetcher : ReadOnlyBase
    {
        #region Business Methods


        /// <summary>
        /// The result list is filled only by DataPortal_Fetch, and callers receive this list itself
        /// from the factory.
        /// </summary>
        private List<Guid> mIDList = new List<Guid>();




        #endregion //Business Methods


        #region Factory Methods

        private RelatedObjectIDFetcher() { }
        /// <summary>
        /// Takes the source object as a type and ID pair, plus the type of the objects wanted.
        /// </summary>
        internal static List<Guid> GetRelatedObjectID(TypeAndID ObjectTypeAndID, RootObjectTypes RelatedObjectType)
        {
            // Any target type other than Client throws NotSupportedException before the data
            // portal is called.
            if (RelatedObjectType != RootObjectTypes.Client)
                throw new System.NotSupportedException(RelatedObjectType.ToString() + " is not currently supported. Object types supported are: Client");

            // The fetched object is cast back and only its ID list is handed to the caller.
            return ((RelatedObjectIDFetcher)DataPortal.Fetch(new Criteria(ObjectTypeAndID, RelatedObjectType))).mIDList;

        }

        #endregion //Factory Methods


        #region DataPortal Hooks


        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            // Clearing first means the list holds only the results of this fetch.
            this.mIDList.Clear();
            // An empty query string marks the case where no query is run; the check after the
            // switch depends on it.
            string mSQL = "";
            //NOTE: Only Client type is supported at this time; so hard coded for it. 
            if (crit.RelatedObjectType == RootObjectTypes.Client)
            {
                // Each case chooses a query keyed on the source object's own ID that yields client
                // IDs in its first column.
                switch (crit.ObjectTypeAndID.RootObjectType)
                {
                    // A client is related to itself, so its ID is added and mSQL stays empty,
                    // which makes the method return before any query.
                    case RootObjectTypes.Client:
                        //Return itself
                        this.mIDList.Add(crit.ObjectTypeAndID.ID);
                        break;
                    case RootObjectTypes.Workorder:
                        mSQL = "SELECT ACLIENTID FROM AWORKORDER WHERE AWORKORDER.AID=@ID";
                        break;
                    case RootObjectTypes.WorkorderItem:
                        // The left outer join still returns a row for a workorder item whose
                        // workorder has no match, unlike the inner joins used below.
                        mSQL = "SELECT AWORKORDER.ACLIENTID FROM AWORKORDERITEM LEFT OUTER JOIN AWORKORDER ON (AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID) WHERE AWORKORDERITEM.AID=@ID";
                        break;
                    case RootObjectTypes.WorkorderItemLabor:
                        // The labor, loan, expense, outside service, part and travel cases all
                        // walk the same chain: child row to workorder item, to workorder, to the
                        // workorder's client.
                        mSQL = "SELECT AWORKORDER.ACLIENTID FROM AWORKORDERITEM INNER JOIN AWORKORDER ON (AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID) INNER JOIN AWORKORDERITEMLABOR ON (AWORKORDERITEM.AID = AWORKORDERITEMLABOR.AWORKORDERITEMID) WHERE (AWORKORDERITEMLABOR.AID = @ID)";
                        break;
                    case RootObjectTypes.WorkorderItemLoan:
                        mSQL = "SELECT AWORKORDER.ACLIENTID FROM AWORKORDERITEM INNER JOIN AWORKORDER ON (AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID) INNER JOIN AWORKORDERITEMLOAN ON (AWORKORDERITEM.AID = AWORKORDERITEMLOAN.AWORKORDERITEMID) WHERE (AWORKORDERITEMLOAN.AID = @ID)";
                        break;
                    case RootObjectTypes.WorkorderItemMiscExpense:
                        mSQL = "SELECT AWORKORDER.ACLIENTID FROM AWORKORDERITEM INNER JOIN AWORKORDER ON (AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID) INNER JOIN AWORKORDERITEMMISCEXPENSE ON (AWORKORDERITEM.AID = AWORKORDERITEMMISCEXPENSE.AWORKORDERITEMID) WHERE (AWORKORDERITEMMISCEXPENSE.AID = @ID)";
                        break;
                    case RootObjectTypes.WorkorderItemOutsideService:
                        mSQL = "SELECT AWORKORDER.ACLIENTID FROM AWORKORDERITEM INNER JOIN AWORKORDER ON (AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID) INNER JOIN AWORKORDERITEMOUTSIDESERVICE ON (AWORKORDERITEM.AID = AWORKORDERITEMOUTSIDESERVICE.AWORKORDERITEMID) WHERE (AWORKORDERITEMOUTSIDESERVICE.AID = @ID)";
                        break;
                    case RootObjectTypes.WorkorderItemPart:
                        mSQL = "SELECT AWORKORDER.ACLIENTID FROM AWORKORDERITEM INNER JOIN AWORKORDER ON (AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID) INNER JOIN AWORKORDERITEMPART ON (AWORKORDERITEM.AID = AWORKORDERITEMPART.AWORKORDERITEMID) WHERE (AWORKORDERITEMPART.AID = @ID)";
                        break;
                    case RootObjectTypes.WorkorderItemTravel:
                        mSQL = "SELECT AWORKORDER.ACLIENTID FROM AWORKORDERITEM INNER JOIN AWORKORDER ON (AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID) INNER JOIN AWORKORDERITEMTRAVEL ON (AWORKORDERITEM.AID = AWORKORDERITEMTRAVEL.AWORKORDERITEMID) WHERE (AWORKORDERITEMTRAVEL.AID = @ID)";
                        break;
                    case RootObjectTypes.WorkorderPreventiveMaintenance:
                        mSQL = "SELECT  AWORKORDER.ACLIENTID FROM AWORKORDERPREVENTIVEMAINTENANCE INNER JOIN AWORKORDER ON (AWORKORDERPREVENTIVEMAINTENANCE.AWORKORDERID = AWORKORDER.AID) WHERE (AWORKORDERPREVENTIVEMAINTENANCE.AID = @ID)";
                        break;
                    case RootObjectTypes.WorkorderQuote:
                        mSQL = "SELECT  AWORKORDER.ACLIENTID FROM AWORKORDERQUOTE INNER JOIN AWORKORDER ON (AWORKORDERQUOTE.AWORKORDERID = AWORKORDER.AID) WHERE (AWORKORDERQUOTE.AID = @ID)";
                        break;
                    case RootObjectTypes.WorkorderService:
                        mSQL = "SELECT  AWORKORDER.ACLIENTID FROM AWORKORDERSERVICE INNER JOIN AWORKORDER ON (AWORKORDERSERVICE.AWORKORDERID = AWORKORDER.AID) WHERE (AWORKORDERSERVICE.AID = @ID)";
                        break;
                    case RootObjectTypes.AssignedDocument:
                        // The document's root object ID is joined to the client table, so only
                        // documents attached directly to a client return a row.
                        mSQL = "SELECT  ACLIENT.AID FROM AASSIGNEDDOC INNER JOIN ACLIENT ON (AASSIGNEDDOC.AROOTOBJECTID = ACLIENT.AID) WHERE (AASSIGNEDDOC.AID = @ID)";
                        break;
                    case RootObjectTypes.ClientNote:
                        mSQL = "SELECT ACLIENTID FROM ACLIENTNOTE WHERE (ACLIENTNOTE.AID = @ID)";
                        break;
                    case RootObjectTypes.ClientServiceRequest:
                        mSQL = "SELECT ACLIENTID FROM ACLIENTSERVICEREQUEST WHERE (ACLIENTSERVICEREQUEST.AID = @ID)";
                        break;
                    case RootObjectTypes.Contract:
                        // Every client on this contract is returned, so one contract can yield
                        // many IDs; dispatch zone and head office below work the same way.
                        mSQL = "SELECT ACLIENT.AID FROM ACLIENT INNER JOIN ACONTRACT ON (ACLIENT.ACONTRACTID = ACONTRACT.AID) WHERE (ACONTRACT.AID = @ID)";
                        break;
                    case RootObjectTypes.DispatchZone:
                        mSQL = "SELECT ACLIENT.AID FROM ACLIENT INNER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID = ADISPATCHZONE.AID) WHERE (ADISPATCHZONE.AID = @ID)";
                        break;
                    case RootObjectTypes.HeadOffice:
                        mSQL = "SELECT ACLIENT.AID FROM  AHEADOFFICE INNER JOIN ACLIENT ON (AHEADOFFICE.AID = ACLIENT.AHEADOFFICEID) WHERE (AHEADOFFICE.AID = @ID)";
                        break;
                    case RootObjectTypes.Project:
                        // One row comes back per workorder in the project and there is no
                        // DISTINCT, so a client with three project workorders appears three times.
                        mSQL = "SELECT ACLIENT.AID FROM APROJECT INNER JOIN AWORKORDER ON (APROJECT.AID = AWORKORDER.APROJECTID) INNER JOIN ACLIENT ON (AWORKORDER.ACLIENTID = ACLIENT.AID) WHERE (APROJECT.AID = @ID)";
                        break;
                    case RootObjectTypes.ServiceBank:
                        // Only service banks whose applies-to ID matches a client return a row.
                        mSQL = "SELECT ACLIENT.AID FROM ASERVICEBANK INNER JOIN ACLIENT ON (ASERVICEBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.AID) WHERE (ASERVICEBANK.AID = @ID)";
                        break;
                    case RootObjectTypes.Unit:
                        mSQL = "SELECT ACLIENT.AID FROM AUNIT INNER JOIN ACLIENT ON (AUNIT.ACLIENTID = ACLIENT.AID) WHERE (AUNIT.AID = @ID)";
                        break;
                    case RootObjectTypes.UnitMeterReading:
                        mSQL = "SELECT ACLIENT.AID FROM AUNIT INNER JOIN ACLIENT ON (AUNIT.ACLIENTID = ACLIENT.AID) INNER JOIN AUNITMETERREADING ON (AUNIT.AID = AUNITMETERREADING.AUNITID) WHERE (AUNITMETERREADING.AID = @ID)";
                        break;
                    case RootObjectTypes.UnitModel:
                        // Every client owning a unit of this model is returned, once for each such
                        // unit.
                        mSQL = "SELECT ACLIENT.AID FROM AUNIT INNER JOIN ACLIENT ON (AUNIT.ACLIENTID = ACLIENT.AID) INNER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID = AUNITMODEL.AID) WHERE (AUNITMODEL.AID = @ID)";
                        break;
                    case RootObjectTypes.User:
                        mSQL = "SELECT ACLIENT.AID FROM AUSER INNER JOIN ACLIENT ON (AUSER.ACLIENTID = ACLIENT.AID) WHERE (AUSER.AID = @ID)";
                        break;
                    case RootObjectTypes.WikiPage:
                        // Like assigned documents, only wiki pages whose root object is a client
                        // give a result.
                        mSQL = "SELECT ACLIENT.AID FROM AWIKIPAGE INNER JOIN ACLIENT ON (AWIKIPAGE.AROOTOBJECTID = ACLIENT.AID) WHERE (AWIKIPAGE.AID = @ID)";
                        break;

                }

                // Reached with an empty string for a Client source and for any source type without
                // a case, leaving the list as it is: one ID or none.
                if (string.IsNullOrEmpty(mSQL))
                    return; //Probably unsupported object type

                SafeDataReader dr = null;
                try
                {
                    dr = DBUtil.GetReaderFromSQLString(mSQL, crit.ObjectTypeAndID.ID);
                    // Reads the first column by position, since the queries above name that column
                    // differently, and adds a row for every result.
                    while (dr.Read())
                        this.mIDList.Add(dr.GetGuid(0));

                }
                finally
                {
                    // The reader is closed whether or not reading throws.
                    if (dr != null) dr.Close();
                }

            }

        }



        #endregion


        #region Criteria

        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// The source object's type and ID; the type selects the query and the ID is bound as
            /// its parameter.
            /// </summary>
            public TypeAndID ObjectTypeAndID;
            public RootObjectTypes RelatedObjectType;
            public Criteria(TypeAndID _ObjectTypeAndID, RootObjectTypes _RelatedObjectType)
            {
                ObjectTypeAndID = _ObjectTypeAndID;

                RelatedObjectType = _RelatedObjectType;
            }
        }
        #endregion


    }//eoc



}//eons
