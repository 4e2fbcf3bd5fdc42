/*
 * Sends an SMS as a plain email through the configured SMTP server with Chilkat MailMan. The
 * outcome goes into the inherited failure flag and error text. IsValid is checked first, so an
 * empty field stops the send before any connection is made.
 */
using System;
using GARRATO.Data;
using Microsoft.Win32;
using Chilkat;

namespace GARRATO.GarroNex.BLL
{
	//-------------------------------------------------
	public class GenSMSMessageDelivery : GenMessageDelivery
	{
		//-------------------------------------------------
		/// <summary>
		///constructor
		/// </summary>
		public GenSMSMessageDelivery()
		{}

		public override Boolean Deliver()
		{
			if(IsValid)
			{
				Chilkat.MailMan mailman = new Chilkat.MailMan();

				bool success = mailman.UnlockComponent("CHILKAT_UNLOCK_CODE");
				mailman.SmtpHost = Host;
				mailman.SmtpPort = Port;

                if (AyaBizUtils.GlobalSettings.NotifySMTPUseSSL)
                    mailman.SmtpSsl = true;

                if (AyaBizUtils.GlobalSettings.NotifySMTPUseTLS)
                    mailman.StartTLS = true;
                   
                mailman.SmtpUsername = Login;
				mailman.SmtpPassword = Password;
	
				Email email = new Email();

				email.Body =AyaBizUtils.ReplaceBareLineFeeds( Message );
				email.Subject = Subject;

				// Semicolon-separated recipient lists become comma-separated. For example
				// "a@x;b@y" turns into "a@x,b@y" and then goes through AddMultipleTo.
				if(ToAddress.Contains(";"))
					ToAddress = ToAddress.Replace(";",",");

				if(ToAddress.Contains(","))
					email.AddMultipleTo(ToAddress);
				else
					email.AddTo("",ToAddress);

				email.From = FromAddress;

			
				if(mailman.SendEmail(email))
				{
					mFailedDelivery = false;
					return true;		//sent out ok
				}
				else
				{
					// Only a send failure takes the error text from MailMan. A validation failure
					// has already set mError inside IsValid.
					mFailedDelivery = true;
					mError = mailman.LastErrorText;
					return false;
				}
			}//end is valid
			return false;	//didn't deliver because not valid
		}//end deliver
		//----------------------------------------------------------
		public override Boolean IsValid  
		{
			get
			{
				// && binds tighter than ||, so a missing message alone is allowed; only an empty
				// message with an empty subject fails. The SMS caller sets Subject to "", so for
				// SMS an empty Message is rejected.
				if( 
											Login == "" ||
											Password == "" ||
											Host == "" ||
											ToAddress == "" ||
											FromAddress == "" ||
											Message == "" && Subject == ""
				  )
				{
					mFailedDelivery = true;
					mError ="SMS delivery error: One or more required fields empty, undeliverable";
					return false;
				}
				return true;
			}			
		}//end prop

		//----------------------------------------------------------
	} //eoc
}//eons
