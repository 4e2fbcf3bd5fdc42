using System;

namespace GARRATO.GarroNex.BLL
{
	//-------------------------------------------------
	/// <summary>
	/// Base of the notification message deliverers (SMTP, SMS, memo, pop up):
	/// holds the message, the addressing and the outcome of the last Deliver
	/// </summary>
	public abstract class GenMessageDelivery
	{
		protected bool mFailedDelivery = false;
		protected string mError = "";

		public string FromAddress = "";
		public string ToAddress = "";
		public string Host = "";
		public int Port = 25;
		public string Login = "";
		public string Password = "";
		public string Message = "";
		public string Subject = "";
		public Guid RootObjectID = Guid.Empty;
		public RootObjectTypes RootObjectType;
		public Guid GarroNexRecipientUserID = Guid.Empty;

		public bool FailedDelivery
		{
			get { return mFailedDelivery; }
		}

		public string Error
		{
			get { return mError; }
		}

		public abstract Boolean Deliver();

		public virtual Boolean IsValid
		{
			get { return true; }
		}
	}

	//-------------------------------------------------
	/// <summary>
	/// Delivers a notification as a memo to a GarroNex user
	/// </summary>
	public class GenMemoMessageDelivery : GenMessageDelivery
	{
		public override Boolean Deliver()
		{
			if (!IsValid)
				return false;
			try
			{
				Memo m = Memo.NewItem();
				m.FromID = User.CurrentThreadUserID;
				m.ToID = GarroNexRecipientUserID;
				m.Subject = Subject;
				m.Message = Message;
				m.Save();
				mFailedDelivery = false;
				return true;
			}
			catch (Exception ex)
			{
				mFailedDelivery = true;
				mError = ex.Message;
				return false;
			}
		}

		public override Boolean IsValid
		{
			get
			{
				if (GarroNexRecipientUserID == Guid.Empty)
				{
					mFailedDelivery = true;
					mError = "Memo delivery error: no recipient, undeliverable";
					return false;
				}
				return true;
			}
		}
	}

	//-------------------------------------------------
	/// <summary>
	/// Delivers a notification as a pop up message to a GarroNex user
	/// </summary>
	public class GenPopUpMessageDelivery : GenMessageDelivery
	{
		public override Boolean Deliver()
		{
			if (!IsValid)
				return false;
			try
			{
				NotifyPopUp.SendPopUp(RootObjectType, RootObjectID, GarroNexRecipientUserID, Message);
				mFailedDelivery = false;
				return true;
			}
			catch (Exception ex)
			{
				mFailedDelivery = true;
				mError = ex.Message;
				return false;
			}
		}

		public override Boolean IsValid
		{
			get
			{
				if (GarroNexRecipientUserID == Guid.Empty)
				{
					mFailedDelivery = true;
					mError = "Pop up delivery error: no recipient, undeliverable";
					return false;
				}
				return true;
			}
		}
	}
}
