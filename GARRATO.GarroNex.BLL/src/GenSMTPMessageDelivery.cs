/*
 * Sends notification email through the configured SMTP server with Chilkat MailMan, and offers a
 * static probe of that server. Deliver first validates the fields. It then builds the connection
 * from the instance's Host, Port, Login and Password plus the global SSL and TLS switches, and
 * records success or the server's error text in the inherited fields. ProbeSMTPServer reads only
 * global settings. It runs once before a batch of SMTP or SMS sends, so the caller can hold back
 * that batch when the server does not answer.
 */
using System;
using GARRATO.Data;
using Microsoft.Win32;


namespace GARRATO.GarroNex.BLL
{
	//-------------------------------------------------
	public class GenSMTPMessageDelivery : GenMessageDelivery
	{
		//-------------------------------------------------
		/// <summary>
		///constructor
		/// </summary>
		public GenSMTPMessageDelivery()
		{}

		public override Boolean Deliver()
		{
			if(IsValid)
			{
				Chilkat.MailMan mailman = new Chilkat.MailMan();

				bool success = mailman.UnlockComponent("CHILKAT_UNLOCK_CODE");

				mailman.SmtpHost = Host;
				mailman.SmtpPort = Port;

                // SSL and StartTLS are only switched on here, never off. When a setting is false,
                // MailMan keeps its own default.
                if (AyaBizUtils.GlobalSettings.NotifySMTPUseSSL)
                    mailman.SmtpSsl = true;

                if (AyaBizUtils.GlobalSettings.NotifySMTPUseTLS)
                    mailman.StartTLS = true;
                   
                mailman.SmtpUsername = Login;
				mailman.SmtpPassword = Password;
	
				Chilkat.Email email = new Chilkat.Email();

				email.Body =AyaBizUtils.ReplaceBareLineFeeds( Message );
				email.Subject = Subject;

				if(ToAddress.Contains(";"))
					ToAddress = ToAddress.Replace(";",",");

				// A single address is added with an empty display name. A list that contains
				// commas, such as "a@x,b@y", goes through AddMultipleTo.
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
					// LastErrorText is copied so the delivery log can record why this message
					// failed.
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
				// Message == "" && Subject == "" is evaluated first. A mail with a subject but no
				// body still passes, while an empty body and an empty subject together fail.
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
					mError ="SMTP delivery error: One or more required fields empty, undeliverable";
					return false;
				}
				return true;
			}			
		}//end prop

		//Simple function to test SMTP connection 
		public static bool ProbeSMTPServer
		{
			get
			{
				Chilkat.MailMan mailman = new Chilkat.MailMan();

				bool success = mailman.UnlockComponent("CHILKAT_UNLOCK_CODE");

				mailman.SmtpHost = AyaBizUtils.GlobalSettings.NotifySMTPHostPortionOnly;
				mailman.SmtpPort = AyaBizUtils.GlobalSettings.NotifySMTPPort;
                
                if(AyaBizUtils.GlobalSettings.NotifySMTPUseSSL)
                    mailman.SmtpSsl = true;

                if (AyaBizUtils.GlobalSettings.NotifySMTPUseTLS)
                    mailman.StartTLS = true;

				mailman.SmtpUsername = AyaBizUtils.GlobalSettings.NotifySMTPAccount;
				mailman.SmtpPassword = AyaBizUtils.GlobalSettings.NotifySMTPPassword;

				// SmtpNoop checks that the server can be reached with the global host, port,
				// SSL/TLS settings and credentials, without sending any mail.
				bool myret=mailman.SmtpNoop();

                if (!myret)
                {
                    // Both the SMTP status code and MailMan's error text are logged, joined by a
                    // CRLF. This logging happens only on failure.
                    NotifyDeliveryLog.LogSMTPConnectFailure("Code:"+mailman.LastSmtpStatus.ToString()+"\r\n"+mailman.LastErrorText);
                }

				return myret;

			}

		}
		//----------------------------------------------------------

	} //eoc
}//eons
