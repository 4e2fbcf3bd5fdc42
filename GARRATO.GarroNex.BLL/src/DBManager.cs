/*
 * Runs privileged database maintenance through the CSLA data portal. It can erase business data,
 * move trial data dates toward today, update the schema, unschedule users and recompute Firebird
 * statistics. Each static entry point on DBManager only delegates to a nested class. Eraser,
 * EvalAdvance and Schemalizer each build a new instance of themselves and pass it to
 * DataPortal.Update, so the real work runs in that instance's DataPortal_Update. Eraser empties
 * tables in dependency order, nulling foreign-key columns before the rows they point at are
 * deleted. EvalAdvance reads the dates in each scheduling-related table, moves them by a fixed
 * span worked out from a reference date, and writes them back one row at a time.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using CSLA.Server;
using GARRATO.Data;
using System.Security;
using System.ComponentModel;


namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Manager class for various database management tasks
    /// </summary>
    [Serializable]
    public partial class DBManager
    {

        #region EraseDatabase
        /// <summary>
        /// Erases all business data (all except any local users and their rights and/or any data held in lookup tables,
        /// currency rates, default service rates etc)
        /// Used for data export only
        /// </summary>
        public static void EraseDatabase(string SafetyKey)
        {

            // Only administrators may erase, except in Lite mode, where this check is skipped
            // entirely. The refusal text comes from the localized text table, not from a literal.
            if (!User.IsAdmin && !AyaBizUtils.Lite)
                throw new SecurityException(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.AdministratorOnlyMessage"));

            // The caller must pass one exact fixed phrase, compared case-sensitively. Null or any
            // other string throws SecurityException before any table is touched, so callers
            // outside the main program cannot erase by accident.
            if (SafetyKey == null || SafetyKey != "I_UNDERSTAND_ALL_DATA_WILL_BE_ERASED_AND_I_ACCEPT_RESPONSIBILITY")
                throw new SecurityException("Invalid safety key!\r\nA safety key is required to avoid accidentally deleting data through a non GarroNex program.\r\nIf you are certain you need to do this, contact support@vendor.example for the safety key to use.");


            // Both guards have passed, so the deletions run inside Eraser.DataPortal_Update via
            // the data portal.
            DBManager.Eraser.EraseEverything();
        }



        #endregion

        #region AdvanceTrialData
        /// <summary>
        /// Moves trial dates forward so that data written relative to ReferenceDate becomes
        /// relative to today. The caller supplies the date the data was built around.
        /// </summary>
        internal static void AdvanceTrialDataDates(DateTime ReferenceDate)
        {
            // ReferenceDate is passed on unchanged; EvalAdvance's constructor turns it into the
            // span to add.
            DBManager.EvalAdvance.Advance(ReferenceDate);
        }
        #endregion

        #region UpdateSchema

        /// <summary>
        /// Hard-coded schema number, returned unchanged on every read with no database lookup.
        /// </summary>
        internal static int RequiredSchema {
            get { 
                return 136;
            }
        }
        /// <summary>
        /// Schema work runs inside a data portal call made by Schemalizer.UpdateSchema.
        /// </summary>
        internal static void UpdateSchema()
        {
            DBManager.Schemalizer.UpdateSchema();
        }
        #endregion
        #region UnscheduleUsers
        /// <summary>
        /// Delegates entirely to the nested UnscheduleAllUsers class and does no checks of its own.
        /// </summary>
        internal static void UnscheduleUsers()
        {
            DBManager.UnscheduleAllUsers.Unschedule();
        }
        #endregion

        #region UnscheduleUsersToLite
        /// <summary>
        /// Same as UnscheduleUsers, but goes through the UnscheduleAllUsersToLite variant.
        /// </summary>
        internal static void UnscheduleUsersToLite()
        {
            DBManager.UnscheduleAllUsersToLite.UnscheduleToLite();
        }
        #endregion

        #region FireBirdRecomputeStatistics
        /// <summary>
        /// Recompute statistics for database
        /// </summary>
        public static void FireBirdRecomputeStatistics()
        {
            // Recomputing statistics applies only to Firebird. On any other database type the
            // method returns without error, so callers need not test the type first.
            if (DBUtil.DB.DBType != DataBaseType.FireBird)
                return;

            DBManager.FBRecomputeStats.Recompute();
        }

        #endregion







        #region Eraser
        /// <summary>
        /// Serializable because DataPortal.Update receives this instance itself and may have to
        /// move it to wherever the portal runs. Browsable(false) hides the class from designers and
        /// property grids.
        /// </summary>
        [Serializable, Browsable(false)]
        public class Eraser
        {

            /// <summary>
            /// The Eraser carries no state; the instance only tells the data portal which
            /// DataPortal_Update to run.
            /// </summary>
            public static void EraseEverything()
            {
                DataPortal.Update(new DBManager.Eraser());
            }
            /// <summary>
            /// Erases all business data (all except any local users and their rights and/or any data held in lookup tables,
            /// currency rates, default service rates etc)
            /// Used for data export only
            /// </summary>
            //Order is done to avoid breaking constraints

            public void DataPortal_Update()
            {

                // One command variable is reused for every parameterised statement below. Each
                // block assigns a fresh command before adding parameters, so no parameters carry
                // over between statements.
                DBCommandWrapper dbcmd = null;

                //SECONDARY FILE CLASSES
                //AUSERMRU
                DeleteTable("AUSERMRU");

                //AADDRESS
                dbcmd = DBUtil.GetCommandFromSQL("DELETE FROM AADDRESS WHERE aRootObjectID <> @ID");
                // Addresses owned by the global address record are kept; every other address row
                // is deleted.
                dbcmd.AddInParameter("@ID", DbType.Guid, Address.GlobalAddressID);
                DBUtil.DB.ExecuteNonQuery(dbcmd);

                //AASSIGNEDDOC
                DeleteTable("AASSIGNEDDOC");

                //CLIENTNOTE
                DeleteTable("aClientNote");

                //CLIENTNOTETYPE
                DeleteTable("aClientNoteType");

                //ACLIENTSERVICEREQUEST
                //Added in schema 87
                try
                {
                    // This table only exists from a later schema onward, hence the surrounding try
                    // block.
                    DeleteTable("aClientServiceRequest");
                }
                catch
                {
                    //do nothing as this is due to a fresh install where it doesn't exist and isn't needed on erase/reimport anyway
                }

                //ACONTACTPHONE
                DeleteTable("aContactPhone");

                //ACONTACT
                DeleteTable("aContact");

                //ACONTACTTITLE
                DeleteTable("aContactTitle");

                //ACONTRACTRATE
                DeleteTable("aContractRate");

                //AMEMO
                DeleteTable("aMemo");

                //ANOTIFYDELIVERYLOG
                DeleteTable("aNotifyDeliveryLog");

                //ANOTIFYSUBSCRIPTIONDELIVERY
                DeleteTable("aNotifySubscriptionDelivery");

                //ANOTIFYDELIVERYSETTINGS
                DeleteTable("aNotifyDeliverySetting");

                //ANOTIFYEVENT
                DeleteTable("aNotifyEvent");
                //ANOTIFYEVENTOFINTEREST
                DeleteTable("aNotifyEventOfInterest");

                //ANOTIFYPOPUP
                DeleteTable("aNotifyPopup");

                //ANOTIFYSUBSCRIBER
                DeleteTable("aNotifySubscriber");

                //ANOTIFYSUBSCRIPTION
                DeleteTable("aNotifySubscription");

                //APARTBYWAREHOUSEINVENTORY
                DeleteTable("aPartByWarehouseInventory");

                //AUNITMETERREADING
                DeleteTable("aUnitMeterReading");


                //AWORKORDERITEMLABOR
                DeleteTable("aWorkorderItemLabor");

                //ALOANITEM PREREQ AWORKORDERITEMLOAN
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE aLoanItem SET aCurrentWorkorderItemLoan=null");
                // Loan items point at their current loan row, so that link is cleared first. This
                // lets aWorkorderItemLoan be deleted, and aLoanItem is deleted only after the
                // loans.
                DBUtil.DB.ExecuteNonQuery(dbcmd);
                //AWORKORDERITEMLOAN
                DeleteTable("aWorkorderItemLoan");
                //ALOANITEM
                DeleteTable("aLoanItem");

                //AWORKORDERITEMMISCEXPENSE
                DeleteTable("aWorkorderItemMiscExpense");

                //AWORKORDERITEMOUTSIDESERVICE
                DeleteTable("aWorkorderItemOutsideService");

                //AWORKORDERITEMPART
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE aPartSerial SET aWorkorderItemPartID=null");
                // Serial numbers reference the work order part they were used on. Clearing that
                // link lets aWorkorderItemPart be deleted, and aPartSerial follows straight after.
                DBUtil.DB.ExecuteNonQuery(dbcmd);
                DeleteTable("aWorkorderItemPart");
                //APARTSERIAL
                DeleteTable("aPartSerial");

                //AWORKORDERITEMPARTREQUEST
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE aPurchaseOrderItem SET aWorkorderItemPartRequestID=null");
                // Purchase order items are not deleted until later in this method, so only their
                // link to part requests is cleared here. That lets aWorkorderItemPartRequest be
                // emptied now.
                DBUtil.DB.ExecuteNonQuery(dbcmd);
                DeleteTable("aWorkorderItemPartRequest");

                //AWORKORDERITEMSCHEDULEDUSER
                DeleteTable("aWorkorderItemScheduledUser");

                //AWORKORDERITEMTASK
                DeleteTable("aWorkorderItemTask");

                //AWORKORDERITEMTRAVEL
                DeleteTable("aWorkorderItemTravel");

                //AWORKORDERITEM
                DeleteTable("aWorkorderItem");

                //AWORKORDERSERVICE
                DeleteTable("aWorkorderService");

                //Had to add this to not break constraints
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE aWorkorder SET aFromQuoteID=null, aFromPMID=null ");
                // A work order can record the quote and the preventive maintenance record it came
                // from. Both links are nulled before those two tables are deleted, while
                // aWorkorder itself still has rows.
                DBUtil.DB.ExecuteNonQuery(dbcmd);
                //has to be done before deleting AWORKORDERQUOTE and AWORKORDERPM' are deleted because there's a constraint
                DeleteTable("aWorkorderQuote");
                DeleteTable("aWorkorderPreventiveMaintenance");


                //AWORKORDER
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE aClient SET aLastWorkorderID=null");
                // Clients and units remember their last work order, so those links are cleared
                // before aWorkorder is emptied.
                DBUtil.DB.ExecuteNonQuery(dbcmd);
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE aUnit SET aLastWorkorderID=null");
                DBUtil.DB.ExecuteNonQuery(dbcmd);
                // Default service template links on clients, users and the global settings row are
                // also cleared in this block, just before the aWorkorder delete.
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE aClient SET ADEFAULTSERVICETEMPLATEID=null");
                DBUtil.DB.ExecuteNonQuery(dbcmd);
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE AUSER SET ADEFAULTSERVICETEMPLATEID=null");
                DBUtil.DB.ExecuteNonQuery(dbcmd);
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE AGLOBAL SET ADEFAULTSERVICETEMPLATEID=null");
                DBUtil.DB.ExecuteNonQuery(dbcmd);
                // By this point every table deleted or nulled above no longer references work
                // orders.
                DeleteTable("aWorkorder");

                //AWORKORDERPRIORITY
                DeleteTable("aPriority");

                //CLEAR AGLOBAL AND AREGION FOREIGN KEY
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE aGlobal SET aWorkorderClosedStatus=null");
                // Global settings and regions both reference a closed work order status, so both
                // are nulled before aWorkorderStatus is deleted.
                DBUtil.DB.ExecuteNonQuery(dbcmd);
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE aRegion SET aWorkorderClosedStatus=null");
                DBUtil.DB.ExecuteNonQuery(dbcmd);
                //AWORKORDERSTATUS
                DeleteTable("aWorkorderStatus");

                //AWORKORDERITEMTYPE
                DeleteTable("aWorkorderItemType");

                //AWORKORDERCATEGORY
                DeleteTable("aWorkorderCategory");


                //APURCHASEORDERRECEIPTITEM
                DeleteTable("aPurchaseOrderReceiptItem");

                //APURCHASEORDERRECEIPT
                DeleteTable("aPurchaseOrderReceipt");

                //APURCHASEORDERITEM
                DeleteTable("aPurchaseOrderItem");

                //APURCHASEORDER
                DeleteTable("aPurchaseOrder");

                //APROJECT
                DeleteTable("aProject");

                //APARTINVENTORYADJUSTMENTITEM
                DeleteTable("aPartInventoryAdjustmentItem");

                //APARTINVENTORYADJUSTMENT
                DeleteTable("aPartInventoryAdjustment");

                //APART
                DeleteTable("aPart");

                //APARTASSEMBLY
                DeleteTable("aPartAssembly");

                //APARTCATEGORY
                DeleteTable("aPartCategory");


                //Clear AUSER.AWAREHOUSE            
                if (!AyaBizUtils.Lite)
                {
                    // Warehouse links are cleared only for users about to be deleted. The
                    // administrator and users with aUserType 6 keep theirs, and the one warehouse
                    // row spared below remains for them.
                    dbcmd = DBUtil.GetCommandFromSQL("UPDATE aUser SET aWarehouseID=null WHERE (aID <> @ID) AND (aUserType<>6)");
                    dbcmd.AddInParameter("@ID", DbType.Guid, User.AdministratorID);
                }
                else
                {
                    // In Lite mode the Lite user is also spared. This WHERE clause mirrors the
                    // aUser delete further down, so each user who keeps a warehouse link also
                    // keeps their row.
                    dbcmd = DBUtil.GetCommandFromSQL("UPDATE aUser SET aWarehouseID=null WHERE (aID <> @ID) AND (aID <> @LITEID) AND (aUserType<>6)");
                    dbcmd.AddInParameter("@ID", DbType.Guid, User.AdministratorID);
                    dbcmd.AddInParameter("@LITEID", DbType.Guid, User.LiteUserID);
                }
                // Runs whichever of the two commands was built in the branch above.
                DBUtil.DB.ExecuteNonQuery(dbcmd);


                //APARTWAREHOUSE
                DeleteTableWithGuidException("aPartWarehouse", new Guid("{FECD26B2-26A4-471B-B68B-54B642029943}"));

                //ARATE
                DeleteTable("aRate");


                //ARATEUNITCHARGEDESCRIPTION
                DeleteTable("aRateUnitChargeDescription");

                //ASCHEDULEABLEUSERGROUP
                DeleteTable("aScheduleableUserGroupUser");
                // Group membership rows go before the groups they belong to.
                DeleteTable("aScheduleableUserGroup");

                //ASCHEDULEMARKER
                DeleteTable("aScheduleMarker");

                //FTS index
                TruncateTable("aSearchDictionary");
                // Both full-text search tables are emptied through TruncateTable, which picks the
                // statement that suits the database type.
                TruncateTable("aSearchKey");

                //ASERVICEBANK
                DeleteTable("aServicebank");

                //ATASKGROUPTASK
                DeleteTable("aTaskGroupTask");

                //ATASKGROUP
                DeleteTable("aTaskGroup");

                //ATASK
                DeleteTable("aTask");


                //AUIGRIDFILTER
                DeleteTable("aGridFilter");


                //AUIUSERGRIDLASTVIEW
                dbcmd = DBUtil.GetCommandFromSQL("DELETE FROM aUIUserGridLastView WHERE aUserID <> @ID");
                // The UI state tables keep only the administrator's rows. Saved grid views,
                // explorer bar layouts, grid layouts and form settings of every other user are
                // removed.
                dbcmd.AddInParameter("@ID", DbType.Guid, User.AdministratorID);
                DBUtil.DB.ExecuteNonQuery(dbcmd);

                //AUIEXPLORERBARLAYOUT
                dbcmd = DBUtil.GetCommandFromSQL("DELETE FROM aUIExplorerBarLayout WHERE aUserID <> @ID");
                dbcmd.AddInParameter("@ID", DbType.Guid, User.AdministratorID);
                DBUtil.DB.ExecuteNonQuery(dbcmd);

                //AUIGRIDLAYOUT
                dbcmd = DBUtil.GetCommandFromSQL("DELETE FROM aUIGridLayout WHERE aUserID <> @ID");
                dbcmd.AddInParameter("@ID", DbType.Guid, User.AdministratorID);
                DBUtil.DB.ExecuteNonQuery(dbcmd);

                //AUIUSERFORMSETTING
                dbcmd = DBUtil.GetCommandFromSQL("DELETE FROM aUIUserFormSetting WHERE aUserID <> @ID");
                dbcmd.AddInParameter("@ID", DbType.Guid, User.AdministratorID);
                DBUtil.DB.ExecuteNonQuery(dbcmd);


                //AUNIT prereq
                DBUtil.DB.ExecuteNonQuery(CommandType.Text, "UPDATE aUnit set aReplacedByUnitID=null");
                // Units can point at a replacement unit and at a parent unit in the same table.
                // Both self-references are nulled so the single DELETE of aUnit does not hit rows
                // that still reference each other.
                DBUtil.DB.ExecuteNonQuery(CommandType.Text, "UPDATE aUnit set aParentUnitID=null");
                //AUNIT
                DeleteTable("aUnit");

                //AUNITMODEL
                DeleteTable("aUnitModel");

                //AUNITMODELCATEGORY
                DeleteTable("aUnitModelCategory");

                //AUNITSERVICETYPE
                DeleteTable("aUnitServiceType");

                //AUSERCERTIFICATIONASSIGNED
                DeleteTable("aUserCertificationAssigned");

                //AUSERCERTIFICATION
                DeleteTable("aUserCertification");

                //AUSERSKILLASSIGNED
                DeleteTable("aUserSkillAssigned");

                //AUSERSKILL
                DeleteTable("aUserSkill");

                //AUSERRIGHT
                dbcmd = DBUtil.GetCommandFromSQL("DELETE FROM aUserRight WHERE aSecurityGroupID <> @ID");
                //NOTE THIS IS HARD CODED HERE, IF THE ADMIN SECURITY GROUP CHANGES THIS NEEDS UPDATING
                dbcmd.AddInParameter("@ID", DbType.Guid, new Guid("{FF0DE42A-0EA0-429B-9643-64355703E8D1}"));
                // Rights of every security group except one fixed group are removed. That same
                // group is the one spared when aSecurityGroup is emptied below, so the kept rights
                // still have their group.
                DBUtil.DB.ExecuteNonQuery(dbcmd);

                //AUSER
                if (!AyaBizUtils.Lite)
                {
                    // Deletes every user except the administrator and users whose aUserType is 6.
                    // The WHERE clause matches the earlier warehouse update.
                    dbcmd = DBUtil.GetCommandFromSQL("DELETE FROM aUser WHERE (aID <> @ID) AND (aUserType<>6)");
                    dbcmd.AddInParameter("@ID", DbType.Guid, User.AdministratorID);
                }
                else
                {
                    // In Lite mode the Lite user's row also survives, alongside the administrator.
                    dbcmd = DBUtil.GetCommandFromSQL("DELETE FROM aUser WHERE (aID <> @ID) AND (aID <> @LITEID) AND (aUserType<>6)");
                    dbcmd.AddInParameter("@ID", DbType.Guid, User.AdministratorID);
                    dbcmd.AddInParameter("@LITEID", DbType.Guid, User.LiteUserID);
                }
                // Runs whichever user delete was built; its rights and UI rows were already pruned
                // above.
                DBUtil.DB.ExecuteNonQuery(dbcmd);

                //ASECURITYGROUP
                DeleteTableWithGuidException("aSecurityGroup", new Guid("{FF0DE42A-0EA0-429B-9643-64355703E8D1}"));

                //ACLIENT
                DeleteTable("aClient");

                //AHEADOFFICE
                DeleteTable("aHeadOffice");

                //ACLIENTGROUP
                DeleteTable("aClientGroup");

                //ACONTRACT
                DeleteTable("aContract");

                //ADISPATCHZONE
                DeleteTable("aDispatchZone");

                //AVENDOR
                DeleteTable("aVendor");

                //AREPORT
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE aReport SET aCreator=@ID, aModifier=@ID");
                // Reports, units of measure and tax codes keep their rows. Their creator and
                // modifier are all set to the administrator, the one user this method always
                // keeps.
                dbcmd.AddInParameter("@ID", DbType.Guid, User.AdministratorID);
                DBUtil.DB.ExecuteNonQuery(dbcmd);

                //AUNITOFMEASURE
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE aUnitOfMeasure SET aCreator=@ID, aModifier=@ID");
                dbcmd.AddInParameter("@ID", DbType.Guid, User.AdministratorID);
                DBUtil.DB.ExecuteNonQuery(dbcmd);

                //ATAXCODE
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE aTaxCode SET aCreator=@ID, aModifier=@ID");
                dbcmd.AddInParameter("@ID", DbType.Guid, User.AdministratorID);
                DBUtil.DB.ExecuteNonQuery(dbcmd);

                //AINTEGRATIONLOG
                DeleteTable("aIntegrationLog");
                DeleteTable("aIntegrationMap");
                // Log and map rows go before the integration rows themselves, the same
                // child-before-parent order used throughout this method.
                DeleteTable("aIntegration");


                //AWIKIPAGE
                DeleteTable("aWikiPage");
                //AFILE
                DeleteTable("aFile");
            }

            /// <summary>
            /// Removes every row with a plain DELETE. sTable is put straight into the SQL text, so
            /// it must be a table name; every caller in this class passes a literal.
            /// </summary>
            public void DeleteTable(string sTable)
            {
                DBUtil.DB.ExecuteNonQuery(CommandType.Text, "DELETE FROM " + sTable);
            }

            public void TruncateTable(string sTable)
            {
                // Firebird gets a DELETE and SQL Server a TRUNCATE TABLE. Any other database type
                // throws ApplicationException, which stops the rest of the erase.
                switch (DBUtil.DB.DBType)
                {
                    case DataBaseType.FireBird:
                        DBUtil.DB.ExecuteNonQuery(CommandType.Text, "DELETE FROM " + sTable);
                        break;
                    case DataBaseType.MSSQL:
                        DBUtil.DB.ExecuteNonQuery(CommandType.Text, "TRUNCATE TABLE " + sTable);
                        break;
                    default:
                        throw new System.ApplicationException("UNKNOWN DB TYPE IN DBManager.Eraser->DeleteTable");

                }


            }

            /// <summary>
            /// Deletes every row except the one whose aID equals gDoNotDelete. It is used to keep
            /// one fixed part warehouse and one fixed security group. If no row has that id, the
            /// table ends up empty.
            /// </summary>
            public void DeleteTableWithGuidException(string sTable, Guid gDoNotDelete)
            {
                DBCommandWrapper dbcmd;
                // The table name is concatenated into the SQL; only the id to keep is passed as a
                // parameter.
                dbcmd = DBUtil.GetCommandFromSQL("DELETE FROM " + sTable + " WHERE aID <> @ID");
                dbcmd.AddInParameter("@ID", DbType.Guid, gDoNotDelete);
                DBUtil.DB.ExecuteNonQuery(dbcmd);
            }

        }
        #endregion

        #region EvalAdvance
        /// <summary>
        /// This is used to advance all dates in trial data in trial installations so data doesn't look so stale
        /// NOTE: IF add any additional date fields to various tables for scheduling or major things add advancement code to this class
        /// </summary>
        [Serializable, Browsable(false)]
        public class EvalAdvance
        {
            /// <summary>
            /// The span added to each non-empty date, fixed once in the constructor and shared by
            /// every table the update touches.
            /// </summary>
            private TimeSpan _ts;
            public EvalAdvance(DateTime ReferenceDate)
            {
                // DateTime.Today is midnight of the current local day, so the span is whole days
                // only when ReferenceDate is also at midnight. For example, a ReferenceDate 30
                // days ago gives 30 days; a ReferenceDate in the future gives a negative span that
                // moves dates backward.
                _ts = DateTime.Today - ReferenceDate;

            }

            public static void Advance(DateTime ReferenceDate)
            {
                // The new instance carries _ts into the portal call, which is why the class must
                // be Serializable.
                DataPortal.Update(new DBManager.EvalAdvance(ReferenceDate));
            }

            public void DataPortal_Update()
            {
                // Each table follows the same pattern: prepare one UPDATE keyed by aID, open a
                // reader over the date columns and the id, and for each row rewrite every date
                // through process.
                DBCommandWrapper dbcmd = null;
                // sd to sd4 are reused across tables. Each loop sets every variable it later
                // binds, so no date from a previous table reaches a new UPDATE.
                SmartDate sd = new SmartDate();
                SmartDate sd2 = new SmartDate();
                SmartDate sd3 = new SmartDate();
                SmartDate sd4 = new SmartDate();


                //aWorkorderItemScheduledUser
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE aWorkorderItemScheduledUser SET aStartDate=@StartDate, aStopDate=@StopDate WHERE aID=@ID");
                SafeDataReader sdr;
                sdr = DBUtil.GetReaderFromSQLString("SELECT   " +
                                                "AWORKORDERITEMSCHEDULEDUSER.ASTARTDATE,  " +
                                                "AWORKORDERITEMSCHEDULEDUSER.ASTOPDATE,  " +
                                                "AWORKORDERITEMSCHEDULEDUSER.AID " +
                                                "FROM " +
                                                "AWORKORDERITEMSCHEDULEDUSER");
                // Row id from the current reader row; it matches the UPDATE back to the row it was
                // read from.
                Guid id;

                while (sdr.Read())
                {
                    // Stored dates are converted to local time before they are shifted, and
                    // process converts them back to UTC, so the span is applied in local terms.
                    sd = DBUtil.ToLocal(sdr.GetSmartDate("aStartDate"));
                    sd2 = DBUtil.ToLocal(sdr.GetSmartDate("aStopDate"));
                    id = sdr.GetGuid("AID");
                    // The command is reused for every row. Clearing first stops each row from
                    // adding a second @ID and second date parameters on top of the previous row's.
                    dbcmd.Command.Parameters.Clear();
                    dbcmd.AddInParameter("@ID", DbType.Guid, id);
                    dbcmd.AddInParameter("@StartDate", DbType.DateTime, this.process(sd));
                    dbcmd.AddInParameter("@StopDate", DbType.DateTime, this.process(sd2));
                    // One UPDATE per row while the reader is still open, so a table costs as many
                    // statements as it has rows.
                    DBUtil.DB.ExecuteNonQuery(dbcmd);
                }
                // Each reader is closed before the variable is pointed at the next table's reader.
                sdr.Close();


                //aScheduleMarker
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE ASCHEDULEMARKER SET aStartDate=@StartDate, aStopDate=@StopDate WHERE aID=@ID");
                sdr = DBUtil.GetReaderFromSQLString("SELECT   " +
                                                "ASCHEDULEMARKER.ASTARTDATE,  " +
                                                "ASCHEDULEMARKER.ASTOPDATE,  " +
                                                "ASCHEDULEMARKER.AID " +
                                                "FROM " +
                                                "ASCHEDULEMARKER");

                // Schedule markers use the same start and stop pairing as scheduled users.
                while (sdr.Read())
                {
                    sd = DBUtil.ToLocal(sdr.GetSmartDate("aStartDate"));
                    sd2 = DBUtil.ToLocal(sdr.GetSmartDate("aStopDate"));
                    id = sdr.GetGuid("AID");
                    dbcmd.Command.Parameters.Clear();
                    dbcmd.AddInParameter("@ID", DbType.Guid, id);
                    dbcmd.AddInParameter("@StartDate", DbType.DateTime, this.process(sd));
                    dbcmd.AddInParameter("@StopDate", DbType.DateTime, this.process(sd2));
                    DBUtil.DB.ExecuteNonQuery(dbcmd);
                }
                sdr.Close();




                //aLaborItemService
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE AWORKORDERITEMLABOR SET ASERVICESTARTDATE=@StartDate, ASERVICESTOPDATE=@StopDate WHERE aID=@ID");
                sdr = DBUtil.GetReaderFromSQLString("SELECT " +
                                                "AWORKORDERITEMLABOR.ASERVICESTARTDATE, " +
                                                "AWORKORDERITEMLABOR.ASERVICESTOPDATE, " +
                                                "AWORKORDERITEMLABOR.AID " +
                                                "FROM " +
                                                "AWORKORDERITEMLABOR");
                // Labor rows shift their service start and stop dates.
                while (sdr.Read())
                {
                    sd = DBUtil.ToLocal(sdr.GetSmartDate("ASERVICESTARTDATE"));
                    sd2 = DBUtil.ToLocal(sdr.GetSmartDate("ASERVICESTOPDATE"));
                    id = sdr.GetGuid("AID");
                    dbcmd.Command.Parameters.Clear();
                    dbcmd.AddInParameter("@ID", DbType.Guid, id);
                    dbcmd.AddInParameter("@StartDate", DbType.DateTime, this.process(sd));
                    dbcmd.AddInParameter("@StopDate", DbType.DateTime, this.process(sd2));
                    DBUtil.DB.ExecuteNonQuery(dbcmd);
                }
                sdr.Close();

                //AWORKORDERITEM
                //AREQUESTDATE
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE AWORKORDERITEM SET AREQUESTDATE=@StartDate WHERE aID=@ID");
                sdr = DBUtil.GetReaderFromSQLString("SELECT " +
                                                "AWORKORDERITEM.AREQUESTDATE, " +
                                                "AWORKORDERITEM.AID " +
                                                "FROM " +
                                                "AWORKORDERITEM");
                // Work order items have only a request date, so only @StartDate is bound.
                while (sdr.Read())
                {
                    sd = DBUtil.ToLocal(sdr.GetSmartDate("AREQUESTDATE"));
                    id = sdr.GetGuid("AID");
                    dbcmd.Command.Parameters.Clear();
                    dbcmd.AddInParameter("@ID", DbType.Guid, id);
                    dbcmd.AddInParameter("@StartDate", DbType.DateTime, this.process(sd));
                    DBUtil.DB.ExecuteNonQuery(dbcmd);
                }
                sdr.Close();



                //AWORKORDERITEMLOAN
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE AWORKORDERITEMLOAN SET AOUTDATE=@StartDate, ARETURNDATE=@StopDate, ADUEDATE=@OtherDate WHERE aID=@ID");
                sdr = DBUtil.GetReaderFromSQLString("SELECT " +
                                                "AWORKORDERITEMLOAN.AOUTDATE, " +
                                            "AWORKORDERITEMLOAN.ADUEDATE, " +
                                            "AWORKORDERITEMLOAN.ARETURNDATE, " +
                                                "AWORKORDERITEMLOAN.AID " +
                                                "FROM " +
                                                "AWORKORDERITEMLOAN");
                while (sdr.Read())
                {
                    // Pairing: AOUTDATE goes to @StartDate, ARETURNDATE to @StopDate and ADUEDATE
                    // to @OtherDate, matching the UPDATE. Columns are read by name, so the
                    // different SELECT order does not matter.
                    sd = DBUtil.ToLocal(sdr.GetSmartDate("AOUTDATE"));
                    sd2 = DBUtil.ToLocal(sdr.GetSmartDate("ARETURNDATE"));
                    sd3 = DBUtil.ToLocal(sdr.GetSmartDate("ADUEDATE"));
                    id = sdr.GetGuid("AID");
                    dbcmd.Command.Parameters.Clear();
                    dbcmd.AddInParameter("@ID", DbType.Guid, id);
                    dbcmd.AddInParameter("@StartDate", DbType.DateTime, this.process(sd));
                    dbcmd.AddInParameter("@StopDate", DbType.DateTime, this.process(sd2));
                    dbcmd.AddInParameter("@OtherDate", DbType.DateTime, this.process(sd3));
                    DBUtil.DB.ExecuteNonQuery(dbcmd);
                }
                sdr.Close();


                //AWORKORDERITEMOUTSIDESERVICE
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE AWORKORDERITEMOUTSIDESERVICE SET ADATESENT=@StartDate, ADATERETURNED=@StopDate, ADATEETA=@OtherDate WHERE aID=@ID");
                sdr = DBUtil.GetReaderFromSQLString("SELECT " +
                                                "AWORKORDERITEMOUTSIDESERVICE.ADATESENT, " +
                                                "AWORKORDERITEMOUTSIDESERVICE.ADATEETA, " +
                                                "AWORKORDERITEMOUTSIDESERVICE.ADATERETURNED, " +
                                            "AWORKORDERITEMOUTSIDESERVICE.AID " +
                                            "FROM " +
                                            "AWORKORDERITEMOUTSIDESERVICE");
                while (sdr.Read())
                {
                    // Pairing: ADATESENT goes to @StartDate, ADATERETURNED to @StopDate and
                    // ADATEETA to @OtherDate, matching the UPDATE text.
                    sd = DBUtil.ToLocal(sdr.GetSmartDate("ADATESENT"));
                    sd2 = DBUtil.ToLocal(sdr.GetSmartDate("ADATERETURNED"));
                    sd3 = DBUtil.ToLocal(sdr.GetSmartDate("ADATEETA"));
                    id = sdr.GetGuid("AID");
                    dbcmd.Command.Parameters.Clear();
                    dbcmd.AddInParameter("@ID", DbType.Guid, id);
                    dbcmd.AddInParameter("@StartDate", DbType.DateTime, this.process(sd));
                    dbcmd.AddInParameter("@StopDate", DbType.DateTime, this.process(sd2));
                    dbcmd.AddInParameter("@OtherDate", DbType.DateTime, this.process(sd3));
                    DBUtil.DB.ExecuteNonQuery(dbcmd);
                }
                sdr.Close();

                //AWORKORDERITEMTRAVEL
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE AWORKORDERITEMTRAVEL SET ATRAVELSTARTDATE=@StartDate, ATRAVELSTOPDATE=@StopDate WHERE aID=@ID");
                sdr = DBUtil.GetReaderFromSQLString("SELECT " +
                                                "AWORKORDERITEMTRAVEL.ATRAVELSTARTDATE, " +
                                                "AWORKORDERITEMTRAVEL.ATRAVELSTOPDATE, " +
                                                "AWORKORDERITEMTRAVEL.AID " +
                                                "FROM " +
                                                "AWORKORDERITEMTRAVEL");
                while (sdr.Read())
                {
                    // Travel rows shift their travel start and stop dates.
                    sd = DBUtil.ToLocal(sdr.GetSmartDate("ATRAVELSTARTDATE"));
                    sd2 = DBUtil.ToLocal(sdr.GetSmartDate("ATRAVELSTOPDATE"));
                    id = sdr.GetGuid("AID");
                    dbcmd.Command.Parameters.Clear();
                    dbcmd.AddInParameter("@ID", DbType.Guid, id);
                    dbcmd.AddInParameter("@StartDate", DbType.DateTime, this.process(sd));
                    dbcmd.AddInParameter("@StopDate", DbType.DateTime, this.process(sd2));
                    DBUtil.DB.ExecuteNonQuery(dbcmd);
                }
                sdr.Close();

                //AWORKORDERPREVENTIVEMAINTENANCE

                dbcmd = DBUtil.GetCommandFromSQL("UPDATE AWORKORDERPREVENTIVEMAINTENANCE SET ANEXTSERVICEDATE=@StartDate, ASTOPGENERATINGDATE=@StopDate, AGENERATEDATE=@OtherDate WHERE aID=@ID");
                sdr = DBUtil.GetReaderFromSQLString("SELECT " +
                                                "AWORKORDERPREVENTIVEMAINTENANCE.ANEXTSERVICEDATE, " +
                                                "AWORKORDERPREVENTIVEMAINTENANCE.AGENERATEDATE, " +
                                                "AWORKORDERPREVENTIVEMAINTENANCE.ASTOPGENERATINGDATE, " +
                                                "AWORKORDERPREVENTIVEMAINTENANCE.AID " +
                                                "FROM " +
                                                "AWORKORDERPREVENTIVEMAINTENANCE");
                while (sdr.Read())
                {
                    // Here sd3 holds ASTOPGENERATINGDATE and is bound to @StopDate, while sd2
                    // holds AGENERATEDATE and is bound to @OtherDate. Swapping the variables would
                    // write each date into the other column.
                    sd = DBUtil.ToLocal(sdr.GetSmartDate("ANEXTSERVICEDATE"));
                    sd3 = DBUtil.ToLocal(sdr.GetSmartDate("ASTOPGENERATINGDATE"));
                    sd2 = DBUtil.ToLocal(sdr.GetSmartDate("AGENERATEDATE"));
                    id = sdr.GetGuid("AID");
                    dbcmd.Command.Parameters.Clear();
                    dbcmd.AddInParameter("@ID", DbType.Guid, id);
                    dbcmd.AddInParameter("@StartDate", DbType.DateTime, this.process(sd));
                    dbcmd.AddInParameter("@StopDate", DbType.DateTime, this.process(sd3));
                    dbcmd.AddInParameter("@OtherDate", DbType.DateTime, this.process(sd2));
                    DBUtil.DB.ExecuteNonQuery(dbcmd);
                }
                sdr.Close();

                dbcmd = DBUtil.GetCommandFromSQL("UPDATE AWORKORDERQUOTE SET AQUOTEREQUESTDATE=@StartDate, AVALIDUNTILDATE=@StopDate, ADATEAPPROVED=@dfour, ADATESUBMITTED=@OtherDate WHERE aID=@ID");
                sdr = DBUtil.GetReaderFromSQLString("SELECT " +
                                                "AWORKORDERQUOTE.AQUOTEREQUESTDATE, " +
                                                "AWORKORDERQUOTE.AVALIDUNTILDATE, " +
                                                "AWORKORDERQUOTE.ADATESUBMITTED, " +
                                                "AWORKORDERQUOTE.ADATEAPPROVED, " +
                                                "AWORKORDERQUOTE.AID " +
                                                "FROM " +
                                                "AWORKORDERQUOTE");
                while (sdr.Read())
                {
                    // Quotes carry four dates: sd holds AQUOTEREQUESTDATE, sd3 AVALIDUNTILDATE,
                    // sd2 ADATESUBMITTED and sd4 ADATEAPPROVED. They bind to @StartDate,
                    // @StopDate, @OtherDate and @dfour to match the UPDATE.
                    sd = DBUtil.ToLocal(sdr.GetSmartDate("AQUOTEREQUESTDATE"));
                    sd3 = DBUtil.ToLocal(sdr.GetSmartDate("AVALIDUNTILDATE"));
                    sd2 = DBUtil.ToLocal(sdr.GetSmartDate("ADATESUBMITTED"));
                    sd4 = DBUtil.ToLocal(sdr.GetSmartDate("ADATEAPPROVED"));
                    id = sdr.GetGuid("AID");
                    dbcmd.Command.Parameters.Clear();
                    dbcmd.AddInParameter("@ID", DbType.Guid, id);
                    dbcmd.AddInParameter("@StartDate", DbType.DateTime, this.process(sd));
                    dbcmd.AddInParameter("@StopDate", DbType.DateTime, this.process(sd3));
                    dbcmd.AddInParameter("@OtherDate", DbType.DateTime, this.process(sd2));
                    dbcmd.AddInParameter("@dfour", DbType.DateTime, this.process(sd4));
                    DBUtil.DB.ExecuteNonQuery(dbcmd);
                }
                sdr.Close();




                dbcmd = DBUtil.GetCommandFromSQL("UPDATE AWORKORDERSERVICE SET ASERVICEDATE=@StartDate, ACLOSEBYDATE=@StopDate WHERE aID=@ID");
                sdr = DBUtil.GetReaderFromSQLString("SELECT " +
                                                "AWORKORDERSERVICE.ASERVICEDATE, " +
                                                "AWORKORDERSERVICE.ACLOSEBYDATE, " +
                                                "AWORKORDERSERVICE.AID " +
                                                "FROM " +
                                                "AWORKORDERSERVICE");
                while (sdr.Read())
                {
                    // Service records shift both their service date and their close-by date.
                    sd = DBUtil.ToLocal(sdr.GetSmartDate("ASERVICEDATE"));
                    sd2 = DBUtil.ToLocal(sdr.GetSmartDate("ACLOSEBYDATE"));
                    id = sdr.GetGuid("AID");
                    dbcmd.Command.Parameters.Clear();
                    dbcmd.AddInParameter("@ID", DbType.Guid, id);
                    dbcmd.AddInParameter("@StartDate", DbType.DateTime, this.process(sd));
                    dbcmd.AddInParameter("@StopDate", DbType.DateTime, this.process(sd2));
                    DBUtil.DB.ExecuteNonQuery(dbcmd);
                }
                sdr.Close();

                //ACLIENTS 
                SmartDate sdnow = new SmartDate(DBUtil.CurrentWorkingDateTime.AddYears(1));

                // Contract expiry dates are not moved by the span. Every client that has one gets
                // the working date plus one year, and clients without one stay null.
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE ACLIENT SET ACONTRACTEXPIRES=@StartDate WHERE ACONTRACTEXPIRES IS NOT NULL");
                dbcmd.Command.Parameters.Clear();
                dbcmd.AddInParameter("@StartDate", DbType.DateTime, sdnow.DBValue);
                DBUtil.DB.ExecuteNonQuery(dbcmd);

                // Head offices get the same one-year expiry as clients, under the same not-null
                // condition.
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE AHEADOFFICE SET ACONTRACTEXPIRES=@StartDate WHERE ACONTRACTEXPIRES IS NOT NULL");
                dbcmd.Command.Parameters.Clear();
                dbcmd.AddInParameter("@StartDate", DbType.DateTime, sdnow.DBValue);
                DBUtil.DB.ExecuteNonQuery(dbcmd);



                //ALASTSCHEDSTART
                if (AyaBizUtils.GlobalX.DBSchemaVersion > 89)
                {
                    // On schema versions above 89, every user's last schedule start and stop dates
                    // are cleared rather than shifted.
                    DBUtil.DB.ExecuteNonQuery(CommandType.Text, "UPDATE AUSER SET ALASTSCHEDSTARTDATE=null");//this includes admin and contractuser and non scheduleable users...whatever
                    DBUtil.DB.ExecuteNonQuery(CommandType.Text, "UPDATE AUSER SET ALASTSCHEDSTOPDATE=null");//this includes admin and contractuser and non scheduleable users...whatever
                }

                //ACLIENTSERVICEREQUEST
                dbcmd = DBUtil.GetCommandFromSQL("UPDATE ACLIENTSERVICEREQUEST SET ACREATED=@StartDate WHERE aID=@ID");
                // Client service requests have only their creation date moved.
                sdr = DBUtil.GetReaderFromSQLString("SELECT " +
                                                                 "ACLIENTSERVICEREQUEST.ACREATED, " +
                                            "ACLIENTSERVICEREQUEST.AID " +
                                            "FROM " +
                                            "ACLIENTSERVICEREQUEST");
                while (sdr.Read())
                {
                    sd = DBUtil.ToLocal(sdr.GetSmartDate("ACREATED"));
                    id = sdr.GetGuid("AID");
                    dbcmd.Command.Parameters.Clear();
                    dbcmd.AddInParameter("@ID", DbType.Guid, id);
                    dbcmd.AddInParameter("@StartDate", DbType.DateTime, this.process(sd));
                    DBUtil.DB.ExecuteNonQuery(dbcmd);
                }
                sdr.Close();
            }

            /// <summary>
            /// Empty dates skip the Add call with the span and stay empty. The date is then
            /// converted to UTC, and its DBValue is what the command parameter receives.
            /// </summary>
            private object process(SmartDate sd)
            {
                if (!sd.IsEmpty)
                    sd.Add(_ts);
                return DBUtil.ToUTC(sd).DBValue;
            }

        }
        #endregion

        #region Schemalizer

        /// <summary>
        /// Used to 'adjust' the DB as needed to keep up with scheme changes
        /// </summary>
        [Serializable, Browsable(false)]
        public partial class Schemalizer
        {
            private IDbConnection _cn;
            private IDbTransaction _tr;


            #region Constructor
            /// <summary>
            /// Parameterless constructor that leaves _cn and _tr unset.
            /// </summary>
            public Schemalizer() { }

            #endregion
            #region UpdateSchema

            /// <summary>
            /// Passes a new Schemalizer to DataPortal.Update, which runs that instance's
            /// DataPortal_Update.
            /// </summary>
            public static void UpdateSchema()
            {

                DataPortal.Update(new DBManager.Schemalizer());

            }


            #endregion UpdateSchema

        }
        #endregion Schemalizer

    }
}
