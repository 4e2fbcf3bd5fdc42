// Stand-in for Chilkat.Email, written from its callers (GARRATO.GarroNex.BLL GenSMTPMessageDelivery, GenSMSMessageDelivery,
// GenProcessClientNotifications): holds one message that MailMan.SendEmail hands to System.Net.Mail.
using System.Collections.Generic;

namespace Chilkat
{
    public class Email
    {
        internal readonly List<System.Net.Mail.MailAddress> To = new List<System.Net.Mail.MailAddress>();
        internal readonly List<KeyValuePair<string, byte[]>> Attachments = new List<KeyValuePair<string, byte[]>>();

        public string Body { get; set; } = "";
        public string Subject { get; set; } = "";
        public string From { get; set; } = "";
        public string Mailer { get; set; } = "";

        public bool AddTo(string friendlyName, string emailAddress)
        {
            try
            {
                To.Add(string.IsNullOrEmpty(friendlyName)
                    ? new System.Net.Mail.MailAddress(emailAddress.Trim())
                    : new System.Net.Mail.MailAddress(emailAddress.Trim(), friendlyName));
                return true;
            }
            catch (System.FormatException)
            {
                return false;
            }
        }

        /// <summary>Adds each address of a comma separated list.</summary>
        public bool AddMultipleTo(string commaSeparatedAddresses)
        {
            bool ok = true;
            foreach (string a in commaSeparatedAddresses.Split(','))
            {
                if (a.Trim().Length > 0 && !AddTo("", a))
                    ok = false;
            }
            return ok;
        }

        public void AddDataAttachment(string fileName, byte[] content)
        {
            Attachments.Add(new KeyValuePair<string, byte[]>(fileName, content));
        }
    }
}
