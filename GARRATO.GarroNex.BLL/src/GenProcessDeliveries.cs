using GARRATO.Data;
using Microsoft.Win32;
using DevExpress.XtraPrinting;
using DevExpress.XtraReports.UI;
using GARRATO.GarroNex.BLL;
namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Go through event queue, see what has to be sent, create the message as per the
	/// parameters in the event and then attempt to send it out, logging the delivery
	/// and deleting the event when done
	/// </summary>
	public class GenProcessDeliveries
	{
		//no instancing, only public methods called directly as statics
		private GenProcessDeliveries(){}

		public static void DeliverNotifications()
		{
			//if not sending messags of any sort, just bug out
			if(AyaBizUtils.GlobalSettings.UseNotification == false)
				return;

			//got messages to send?
			NotificationList List = NotificationList.GetList();
			if(List.Count == 0)
				return;

			//Optimize SMTP/SMS attempts by probing connection boolean to avoid repeated failure attempts
			bool smtpValid = false;

			//Only probe the connection if there are SMTP based messages
			bool probeValid = false;

			//if there are SMTP/SMS messages then test the connection
			foreach(NotificationList.NotificationListInfo info in List)
			{
				if(info.DeliveryMethod == NotifyDeliveryMethods.SMTP || info.DeliveryMethod == NotifyDeliveryMethods.SMS)
				{
					probeValid = true;
					break;
				}
			}

			//if SMTP based messages probe now
			if(probeValid)
			{
				smtpValid = GenSMTPMessageDelivery.ProbeSMTPServer;

				//If SMTP probe failed and retry setting is off then attempt delivery regardless
				if(!smtpValid && !AyaBizUtils.GlobalSettings.SMTPRetry)
				{
					smtpValid = true;
				}
			}

			foreach(NotificationList.NotificationListInfo info in List)
			{
				switch(info.DeliveryMethod)
				{
					//SMS
					case NotifyDeliveryMethods.SMS:
						if(smtpValid)
						{
							//create and deliver SMS
							GenSMSMessageDelivery sms = new GenSMSMessageDelivery();
							sms.FromAddress = AyaBizUtils.GlobalSettings.NotifySMTPFrom;

							sms.Host = AyaBizUtils.GlobalSettings.NotifySMTPHostPortionOnly;
							sms.Port = AyaBizUtils.GlobalSettings.NotifySMTPPort;
							sms.Login = AyaBizUtils.GlobalSettings.NotifySMTPAccount;
							sms.Password = AyaBizUtils.GlobalSettings.NotifySMTPPassword;

							sms.Message = AyaBizUtils.ReplaceBareLineFeeds(info.Message);
							sms.Subject = "";	//no subject for SMS
							sms.ToAddress = info.Address;
							sms.Deliver();

							LogAndRemoveEvent(info, sms.FailedDelivery, sms.Error);
						}
						break;
					//SMTP
					case NotifyDeliveryMethods.SMTP:
						if(smtpValid)
						{
							//create and deliver SMTP email
							GenSMTPMessageDelivery smtp = new GenSMTPMessageDelivery();
							smtp.FromAddress = AyaBizUtils.GlobalSettings.NotifySMTPFrom;

							smtp.Host = AyaBizUtils.GlobalSettings.NotifySMTPHostPortionOnly;
							smtp.Port = AyaBizUtils.GlobalSettings.NotifySMTPPort;
							smtp.Login = AyaBizUtils.GlobalSettings.NotifySMTPAccount;
							smtp.Password = AyaBizUtils.GlobalSettings.NotifySMTPPassword;

							smtp.Message = info.Message;
							smtp.Subject = info.Subject;
							smtp.ToAddress = info.Address;
							smtp.RootObjectID = info.RootObjectID;
							smtp.RootObjectType = info.RootObjectType;

							smtp.Deliver();

							LogAndRemoveEvent(info, smtp.FailedDelivery, smtp.Error);
						}
						break;
					//GarroNex memo
        			case NotifyDeliveryMethods.Memo:
						
						GenMemoMessageDelivery memo = new GenMemoMessageDelivery();
						memo.GarroNexRecipientUserID = info.DeliverToUserID;
						memo.Message = info.Message;
						memo.Subject = info.Subject;
						memo.RootObjectID = info.RootObjectID;
						memo.RootObjectType = info.RootObjectType;
						memo.Deliver();

						LogAndRemoveEvent(info, memo.FailedDelivery, memo.Error);
						break;
					//GarroNex popup
					case NotifyDeliveryMethods.PopUp:

						GenPopUpMessageDelivery popup = new GenPopUpMessageDelivery();
						popup.GarroNexRecipientUserID = info.DeliverToUserID;
						popup.Message = info.Message;
						popup.Subject = "";	//no subject for popups
						popup.RootObjectID = info.RootObjectID;
						popup.RootObjectType = info.RootObjectType;
						popup.Deliver();

						LogAndRemoveEvent(info, popup.FailedDelivery, popup.Error);
						break;
				}
			}

		}

		private static void LogAndRemoveEvent(NotificationList.NotificationListInfo info, bool failed, string error)
		{
			//if failed then do not remove the event here
			if(!failed)
				NotifyEvent.RemoveDeliveredEvent(info.NotifyEventID);

			//Log the message attempt
			NotifyDeliveryLog.LogDelivery(
				info.RootObjectType,
				info.RootObjectID,
				info.EventType,
				info.DeliverToUserID,
				!failed,
				info.GuidValue,
				info.DeliveryMethod,
				error,
				DBUtil.CurrentWorkingDateTime);

			//may not have been removed above, call again it will not error in this case
			NotifyEvent.RemoveDeliveredEvent(info.NotifyEventID);
		}

	}//eoc
}//eons
