using System;
using System.Collections.Generic;
using System.Text;
using System.Security.Cryptography;
using Chilkat;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Product and company neutral notification processing routine
    /// </summary>
    public class GenProcessClientNotifications
    {
        private GenProcessClientNotifications() { }
        /// <summary>
        /// The core notification processing that doesn't deal with the specifics of scheduling a task to deal with those details in another context
        /// </summary>
        public static void DeliverNotifications()
        {
            if (!AyaBizUtils.GlobalSettings.UseNotification)
                return; //notifications being pushed off no sense fooling around


            ClientNotificationList theList = ClientNotificationList.GetList();
            //No notifications in queue, nothing to do
            if (theList.Count == 0)
                return;

            NotifyDeliveryLog.LogSMTPDeliveryMessage("Found " + theList.Count.ToString() + " Client notification messages awaiting delivery");
            MailMan mm = new MailMan();
            mm.UnlockComponent("YOUR-CHILKAT-UNLOCK-CODE");
            mm.SmtpHost = AyaBizUtils.GlobalSettings.NotifySMTPHostPortionOnly;
            mm.SmtpPort = AyaBizUtils.GlobalSettings.NotifySMTPPort;
            if (AyaBizUtils.GlobalSettings.NotifySMTPUseSSL)
                mm.SmtpSsl = true;
            if (AyaBizUtils.GlobalSettings.NotifySMTPUseTLS)
                mm.StartTLS = true;

            mm.SmtpUsername = AyaBizUtils.GlobalSettings.NotifySMTPAccount;
            mm.SmtpPassword = AyaBizUtils.GlobalSettings.NotifySMTPPassword;
            //First check SMTP server for availability
            //The chilkat library resets connection between each email being sent, so check first up here

            if (!mm.SmtpNoop())
            {
                NotifyDeliveryLog.LogSMTPConnectFailure("Code:" + mm.LastSmtpStatus.ToString() + "\r\n" + mm.LastErrorText);
                //If this is the first attempt then set the notification messages to retry because the server may be momentarily down so
                //just leave them alone
                if (AyaBizUtils.GlobalSettings.SMTPRetry)
                { return; }
                //Otherwise it's set for no retry, continue and process them all as failures.
            }

            //hash values of body + event details used to identify duplicates so they can be skipped
            List<string> hashList = new List<string>();

            foreach (ClientNotificationList.ClientNotificationListInfo theEvent in theList)
            {
                //Send each one out
                string eventDetails = string.Empty;
                try
                {
                    ClientNotifyEvent theEventObject = ClientNotifyEvent.GetItem(theEvent.mID);
                    string[] contentParts = theEventObject.GetContentAsString.Split('|');
                    int contentPartLength = contentParts.GetLength(0);

                    if (contentPartLength < 5 || contentParts[0] != "CLIENTNOTIFYEVENT")
                    {
                        NotifyDeliveryLog.LogClientDelivery(theEventObject.ClientID, false, "Invalid event data: " + theEventObject.GetContentAsString);
                        //delete it to move on
                        ClientNotifyEvent.DeleteItem(theEventObject.ID);

                        continue;//Next message
                    }

                    //Create and load email object
                    Email email = new Email();

                    email.Mailer = AyaBizUtils.ReplaceBareLineFeeds("GarroNex service management software licensed to " + AyaBizUtils.REGTO);

                    email.Body = AyaBizUtils.ReplaceBareLineFeeds(contentParts[1]);
                    email.Subject = AyaBizUtils.ReplaceBareLineFeeds(contentParts[2]);
                    string recipient = AyaBizUtils.ReplaceBareLineFeeds(contentParts[3]);

                    //LOG: Make a log entry for this notification
                    eventDetails = recipient + "|" + email.Subject;
                    //get woid
                    if (contentPartLength > 4)
                        eventDetails += "|woid:" + contentParts[4];

                    //Get report ref 
                    if (contentPartLength > 5)
                        eventDetails += "|woid:" + contentParts[5];

                    NotifyDeliveryLog.LogSMTPDeliveryMessage("Preparing to send client notification: " + eventDetails);
                    //replace semi colon with comma (seemed to cause trouble)
                    if (recipient.Contains(";"))
                        recipient = recipient.Replace(";", ",");
                    //it's possible that this category of notification is meant for multiple recipients (observer)
                    //for that to happen there'd have had to be multiple setups that include multiple destination entries
                    if (recipient.Contains(","))
                        email.AddMultipleTo(recipient);
                    else
                        email.AddTo("", recipient);
                    email.From = AyaBizUtils.ReplaceBareLineFeeds(contentParts[4]);

                    //Attachments?
                    if (contentPartLength > 5)
                    {
                        string reportRequested = contentParts[5];
                        if (!string.IsNullOrEmpty(reportRequested))
                        {
                            //LOG add attachment info to event details
                            eventDetails += "|woid:" + reportRequested;


                            //It's for a specific workorder, gotta get the id out of it so we can get the workorder and
                            //load the report

                            Guid wo = new Guid(reportRequested);
                            Report rep = Report.GetItem(new Guid(contentParts[6]));
                            object theReport = null;
                            if (rep.ReportKey == "WorkorderServiceList")
                                theReport = WorkorderServiceList.GetListForSingleItem(wo);
                            else if (rep.ReportKey == "WorkorderServiceDetailed")
                                theReport = WorkorderServiceDetailedReportData.GetItem(wo);
                            else if (rep.ReportKey == "WorkorderQuoteList")
                                theReport = WorkorderQuoteList.GetListForSingleItem(wo);
                            else if (rep.ReportKey == "WorkorderQuoteDetailed")
                                theReport = WorkorderQuoteDetailedReportData.GetItem(wo);

                            //LOG add report to log
                            eventDetails += "|reportkey:" + rep.ReportKey + "|reportid:" + contentParts[6];
                            email.AddDataAttachment(DateTime.Now.ToString("yyyy_MM_dd_HH_mm") + ".pdf", ReportGenerator.GetReportAsPDF(rep, theReport).ToArray());
                        }

                    }

                    //checksum the contents so duplicates are skipped
                    string hash = CheckSum(email.Body + eventDetails);


                    eventDetails += "|hash:" + hash;


                    if (!hashList.Contains(hash))
                    {
                        hashList.Add(hash);
                    }
                    else
                    {
                        NotifyDeliveryLog.LogSMTPDeliveryMessage("Skipping duplicate: " + eventDetails);
                        //delete it to move on
                        ClientNotifyEvent.DeleteItem(theEventObject.ID);
                        continue;
                    }

                    NotifyDeliveryLog.LogSMTPDeliveryMessage("Delivering: " + eventDetails);

                    if (mm.SendEmail(email))
                    {
                        //Log it
                        NotifyDeliveryLog.LogClientDelivery(theEventObject.ClientID, true, "");
                        //delete it for real
                        ClientNotifyEvent.DeleteItem(theEventObject.ID);
                    }
                    else
                    {

                        //Log it
                        NotifyDeliveryLog.LogClientDelivery(theEventObject.ClientID, false, mm.LastErrorText);

                        //delete it for real
                        ClientNotifyEvent.DeleteItem(theEventObject.ID);
                    }
                }
                catch (Exception ex)
                {
                    //Get the inner most exception
                    while (ex.InnerException != null)
                        ex = ex.InnerException;

                    if (string.IsNullOrEmpty(eventDetails))
                        eventDetails = "UNKNOWN MESSAGE";

                    NotifyDeliveryLog.LogSMTPDeliveryMessage("ClientNotify Exception during delivery:   Full error is:\r\n" + ex.Message + "\r\nMessage: " + eventDetails);
                }
            }//for each entry object

        }


        /// <summary>
        /// Generate a md5sum of the supplied string
        /// </summary>
        /// <param name="input"></param>
        /// <returns></returns>
        public static string CheckSum(string input)
        {
            string hash = String.Empty;
            using (var md5 = System.Security.Cryptography.MD5.Create())
            {
                hash = BitConverter.ToString(md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(input))).Replace("-", String.Empty);
            }
            return hash;
        }
    }
}
