/*
 * Records the outcome of one notification delivery as a row in aNotifyDeliveryLog. Each static
 * helper cuts its message to at most 500 characters, keeping the end, then builds an instance and
 * passes it to DataPortal.Update, which runs DataPortal_Update. That method first deletes log rows
 * older than seven days before the current working date-time and then inserts the new row. Old
 * rows are therefore pruned only when something new is logged. Instances are only written, never
 * read back here.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Purely a log class it is called during mail delivery to record success or failure in delivery of notifications
	/// </summary>
	[Serializable()]
	public class NotifyDeliveryLog
	{
        private Guid _RootObjectID;
        private RootObjectTypes _RootObjectType;
        private int _EventType;
        private Guid _ToUserID;
        private Guid _GuidValue;
        private bool _Delivered;
        private NotifyDeliveryMethods _DeliveryMethod;
        private string _ErrorMessage;
        private DateTime _DeliveryDate;
        /// <summary>
        /// Guid.Empty for every entry except those written by LogClientDelivery.
        /// </summary>
        private Guid _ToClientID;
        /// <summary>
        /// This constructor keeps the first 500 characters, while the static helpers keep the last
        /// 500. A message passed through a helper is already at most 500 long, so this cut only
        /// affects direct callers. A null message throws at the Length check.
        /// </summary>
        public NotifyDeliveryLog(RootObjectTypes RootObjectType, 
                                    Guid RootObjectID, int EventType, Guid ToUserID, 
                                    bool Delivered, Guid GuidValue, NotifyDeliveryMethods DeliveryMethod, 
                                    string ErrorMessage, DateTime DeliveryDate, Guid ToClientID)
        {
            _RootObjectType = RootObjectType;
            _RootObjectID = RootObjectID;
            _EventType = EventType;
            _ToUserID = ToUserID;
            _Delivered = Delivered;
            _GuidValue = GuidValue;
            _DeliveryMethod = DeliveryMethod;
            _DeliveryDate = DeliveryDate;
            _ToClientID = ToClientID;
            if (ErrorMessage.Length > 500)
                _ErrorMessage = ErrorMessage.Substring(0, 500);
            else
                _ErrorMessage = ErrorMessage;
        }

        public static void LogDelivery(RootObjectTypes RootObjectType, 
                                        Guid RootObjectID, int EventType, Guid ToUserID, 
                                        bool Delivered, Guid GuidValue, NotifyDeliveryMethods DeliveryMethod, 
                                        string ErrorMessage, DateTime DeliveryDate)
        {
            // Keeps the tail of the message. Example: a 650-character message is cut to the
            // characters from index 150 to 649.
            if (ErrorMessage.Length > 500)
                ErrorMessage = ErrorMessage.Substring(ErrorMessage.Length - 500);

            DataPortal.Update(new NotifyDeliveryLog(RootObjectType, RootObjectID, EventType, ToUserID, Delivered, GuidValue, DeliveryMethod, ErrorMessage, DeliveryDate, Guid.Empty));
        }

        /// <summary>
        /// Uses the client as both root object ID and client ID, with root type Client, event type
        /// 0, the current thread's user, the SMTP method, and the working date-time.
        /// </summary>
        public static void LogClientDelivery(Guid ClientID, bool Delivered, string ErrorMessage)
        {
            if (ErrorMessage.Length > 500)
                ErrorMessage = ErrorMessage.Substring(ErrorMessage.Length - 500);

            DataPortal.Update(new NotifyDeliveryLog(RootObjectTypes.Client, ClientID, 0, User.CurrentThreadUserID, Delivered, Guid.Empty, NotifyDeliveryMethods.SMTP, ErrorMessage, DBUtil.CurrentWorkingDateTime, ClientID));
        }
        
        /// <summary>
        /// No business object is involved, so root type is Nothing and a fresh Guid fills the root
        /// object ID. The row is addressed to the administrator and marked not delivered.
        /// </summary>
        public static void LogSMTPConnectFailure(string ErrorMessage)
        {
            if (ErrorMessage.Length > 500)
            {
                ErrorMessage = ErrorMessage.Substring(ErrorMessage.Length - 500);
            }
            DataPortal.Update(new NotifyDeliveryLog(RootObjectTypes.Nothing, Guid.NewGuid(), 0, User.AdministratorID, false, Guid.Empty, NotifyDeliveryMethods.SMTP, ErrorMessage, DBUtil.CurrentWorkingDateTime, Guid.Empty));
        }
        /// <summary>
        /// Same shape as a connect failure but marked delivered, so it records an informational
        /// SMTP message, not an error.
        /// </summary>
        public static void LogSMTPDeliveryMessage(string Message)
        {
            if (Message.Length > 500)
                Message = Message.Substring(Message.Length - 500);

            DataPortal.Update(new NotifyDeliveryLog(RootObjectTypes.Nothing, Guid.NewGuid(), 0, User.AdministratorID, true, Guid.Empty, NotifyDeliveryMethods.SMTP, Message, DBUtil.CurrentWorkingDateTime, Guid.Empty));
        }
        /// <summary>
        /// Writes the same kind of row as LogSMTPConnectFailure: root type Nothing, the
        /// administrator as recipient, not delivered.
        /// </summary>
        public static void LogClientSMTPConnectFailure(string ErrorMessage)
        {
            if (ErrorMessage.Length > 500)
            {
                ErrorMessage = ErrorMessage.Substring(ErrorMessage.Length - 500);
            }
            DataPortal.Update(new NotifyDeliveryLog(RootObjectTypes.Nothing, Guid.NewGuid(), 0, User.AdministratorID, false, Guid.Empty, NotifyDeliveryMethods.SMTP, ErrorMessage, DBUtil.CurrentWorkingDateTime, Guid.Empty));
        }
        
        #region DataPortal_Update
		/// <summary>
		/// Pruning runs before every insert, as a separate command.
		/// </summary>
		public void DataPortal_Update()
		{
            //First delete any old logs
            //clear notify delivery log
            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aNotifyDeliveryLog WHERE (aDeliveryDate < @SEVENDAYSAGO)");
            // The cutoff is the working date-time minus seven days, converted to UTC to match the
            // stored delivery dates.
            cmd.AddInParameter("@SEVENDAYSAGO", DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime.AddDays(-7)));
            DBUtil.DB.ExecuteNonQuery(cmd);
            cmd = DBUtil.GetCommandFromSQL("INSERT INTO aNotifyDeliveryLog " +
                                                            @"(aRootObjectType, aRootObjectID, aEventType,
                                                                aGuidValue, aDeliveryDate, aToUserID, aDeliveryMethod, 
                                                                aDelivered, aErrorMessage, aToClientID ) " +
                                                          @"VALUES (@RootObjectType,@RootObjectID,@EventType,@GuidValue, @DeliveryDate, @ToUserID,
                                                                @DeliveryMethod, @Delivered, @ErrorMessage, @ToClientID ) ");
            cmd.AddInParameter("@RootObjectID", DbType.Guid, _RootObjectID);
            cmd.AddInParameter("@GuidValue", DbType.Guid, _GuidValue);
            // Enum values and the event type are stored as Int16 columns.
            cmd.AddInParameter("@RootObjectType", DbType.Int16, (int)_RootObjectType);
            cmd.AddInParameter("@EventType", DbType.Int16, _EventType);
            cmd.AddInParameter("@ToUserID", DbType.Guid, _ToUserID);
            // Delivery dates are stored in UTC; the helpers pass local working time or a
            // caller-supplied date.
            cmd.AddInParameter("@DeliveryDate", DbType.DateTime, DBUtil.ToUTC(_DeliveryDate));
            cmd.AddInParameter("@Delivered", DbType.Boolean, _Delivered);
            cmd.AddInParameter("@DeliveryMethod", DbType.Int16, (int)_DeliveryMethod);
            cmd.AddInParameter("@ErrorMessage", DbType.String, _ErrorMessage);
            cmd.AddInParameter("@ToClientID", DbType.Guid, _ToClientID);
            DBUtil.DB.ExecuteNonQuery(cmd);
        }
        #endregion

        
	}
}
