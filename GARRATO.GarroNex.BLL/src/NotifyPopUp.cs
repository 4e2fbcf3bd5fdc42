/*
 * Queues a pop-up notification for one user as a row in aNotifyPopUp, and removes such a row by
 * its ID. SendPopUp builds the object through the private constructor, which assigns a fresh ID,
 * stamps the current working date as the delivery date and caps the text at 4000 characters. It
 * then hands the object to DataPortal.Update, whose override only inserts. DeleteItem wraps the ID
 * in a Criteria object, and DataPortal.Delete removes the row inside its own transaction.
 */
using System;
using System.Text;
using CSLA;
using CSLA.Data;
using System.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// NotifyPopUp is the pop up queue.
    /// Like the Notify Log, it is added and fed to people by the scheduling engine which checks this table and issues the
    /// notification when it comes time.
    /// </summary>
    [Serializable()]
    public class NotifyPopUp : BusinessBase
    {

        #region Business Methods

        #region Private Fields
        private Guid _ID;
        private string _Message;
        private Guid _ToUserID;
        private Guid _RootObjectID;
        private RootObjectTypes _RootObjectType;
        private DateTime _DeliveryDate;
        #endregion

        #region Constructor
        /// <summary>
        /// Create new event
        /// </summary>
        private NotifyPopUp(RootObjectTypes RootObjectType, Guid RootObjectID, Guid ToUserID, string Message)
        {
            _ID = Guid.NewGuid();
            _DeliveryDate = DBUtil.CurrentWorkingDateTime;
            _RootObjectType = RootObjectType;
            _RootObjectID  = RootObjectID;
            _ToUserID = ToUserID;
            // Text longer than 4000 characters keeps only its first 4000; a 4500-character message
            // loses its last 500. Length is read first, so a null Message throws here.
            if (Message.Length > 4000)
                _Message = Message.Substring(0, 4000);
            else
                _Message = Message;
        }

        private NotifyPopUp() { /* require use of factory methods */ }
        #endregion

        #region Public Methods
        public static void SendPopUp(RootObjectTypes RootObjectType, Guid RootObjectID, Guid ToUserID, string Message)
        {
            // A fresh object is built for each call, so every call inserts a new row with its own
            // ID.
            DataPortal.Update(new NotifyPopUp(RootObjectType, RootObjectID, ToUserID, Message));
        }

        public static void DeleteItem(Guid _ID)
        {
            DataPortal.Delete(new Criteria(_ID));
        }

        #endregion

        #region DataAccess




        /// <summary>
        /// Runs the INSERT no matter what the object's new or dirty state is; this class has no
        /// update path for an existing row.
        /// </summary>
        protected override void DataPortal_Update()
        {
            //ONLY AN INSERT IS ALLOWED in the scope of this object

            DBCommandWrapper cmdWrapper = DBUtil.GetCommandFromSQL(
                "INSERT INTO aNotifyPopUp (aID, aRootObjectType, aRootObjectID, aDeliveryDate, aToUserID,  aMessage ) " +
                "VALUES (@ID, @RootObjectType,@RootObjectID, @DeliveryDate, @ToUserID,  @Message )");
            cmdWrapper.AddInParameter("@RootObjectID", DbType.Guid, _RootObjectID);
            cmdWrapper.AddInParameter("@ID", DbType.Guid, _ID);
            // The enum is stored through its integer value in a 16-bit column; NotifyPopUpList
            // reads it back with GetInt16.
            cmdWrapper.AddInParameter("@RootObjectType", DbType.Int16, ((int)_RootObjectType));
            cmdWrapper.AddInParameter("@ToUserID", DbType.Guid, _ToUserID);
            // The delivery date is held in local working time and converted to UTC only when
            // written; NotifyPopUpList converts it back with ToLocal.
            cmdWrapper.AddInParameter("@DeliveryDate", DbType.DateTime, DBUtil.ToUTC(_DeliveryDate));
            cmdWrapper.AddInParameter("@Message", DbType.String, _Message);
            DBUtil.DB.ExecuteNonQuery(cmdWrapper);

        }

        #region Criteria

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

        protected override void DataPortal_Delete(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            StringBuilder sb = new StringBuilder("DELETE FROM aNotifyPopUp WHERE aID = @ID;");
            DBCommandWrapper cmdWrapper = DBUtil.GetCommandFromSQL(sb.ToString());
            cmdWrapper.AddInParameter("@ID", DbType.Guid, crit.ID);

            using (IDbConnection conn = DBUtil.DB.GetConnection())
            {
                conn.Open();
                // The single delete still runs in an explicit transaction, so a failure is rolled
                // back and the exception is rethrown to the caller.
                IDbTransaction tr = conn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cmdWrapper, tr);
                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    throw;
                }
                finally
                {
                    conn.Close();
                }
            }

        }

        #endregion

        #endregion  // Business Methods
    }
}
