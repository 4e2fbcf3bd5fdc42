// Stand-in for Chilkat.MailMan, written from its callers (GARRATO.GarroNex.BLL's notification senders): sends through
// System.Net.Mail.SmtpClient and probes the server with a short SMTP dialogue (greeting, NOOP, QUIT).
using System;
using System.IO;
using System.Net.Sockets;

namespace Chilkat
{
    public class MailMan
    {
        public string SmtpHost { get; set; } = "";
        public int SmtpPort { get; set; } = 25;
        public bool SmtpSsl { get; set; }
        public bool StartTLS { get; set; }
        public string SmtpUsername { get; set; } = "";
        public string SmtpPassword { get; set; } = "";
        public string LastErrorText { get; private set; } = "";
        public int LastSmtpStatus { get; private set; }

        /// <summary>No licence is involved in this stand-in; the component is always usable.</summary>
        public bool UnlockComponent(string code)
        {
            // The code argument is ignored and true comes back every time in this stub, whereas
            // Chilkat checks the unlock code it is given.
            return true;
        }

        public bool SendEmail(Email email)
        {
            LastErrorText = "";
            try
            {
                using (var msg = new System.Net.Mail.MailMessage())
                {
                    msg.From = new System.Net.Mail.MailAddress(email.From);
                    foreach (var a in email.To) msg.To.Add(a);
                    msg.Subject = email.Subject ?? "";
                    msg.Body = email.Body ?? "";
                    if (!string.IsNullOrEmpty(email.Mailer)) msg.Headers.Add("X-Mailer", email.Mailer);
                    foreach (var att in email.Attachments)
                        msg.Attachments.Add(new System.Net.Mail.Attachment(new MemoryStream(att.Value), att.Key));
                    using (var client = new System.Net.Mail.SmtpClient(SmtpHost, SmtpPort))
                    {
                        // SmtpClient's EnableSsl only upgrades a plain connection with STARTTLS,
                        // so with SmtpSsl set this stub does not open the implicit TLS connection
                        // that Chilkat uses for SmtpSsl.
                        client.EnableSsl = SmtpSsl || StartTLS;
                        if (!string.IsNullOrEmpty(SmtpUsername))
                            client.Credentials = new System.Net.NetworkCredential(SmtpUsername, SmtpPassword);
                        client.Send(msg);
                    }
                }
                // A fixed 250 is stored here, not a code read from the server's reply as Chilkat
                // records it.
                LastSmtpStatus = 250;
                return true;
            }
            catch (System.Net.Mail.SmtpException ex)
            {
                LastSmtpStatus = (int)ex.StatusCode;
                LastErrorText = ex.ToString();
                return false;
            }
            catch (Exception ex)
            {
                LastErrorText = ex.ToString();
                return false;
            }
        }

        /// <summary>Connects to the SMTP server and exchanges NOOP; true when the server answers 250.</summary>
        public bool SmtpNoop()
        {
            LastErrorText = "";
            try
            {
                using (var tcp = new TcpClient())
                {
                    tcp.ReceiveTimeout = tcp.SendTimeout = 15000;
                    tcp.Connect(SmtpHost, SmtpPort);
                    Stream s = tcp.GetStream();
                    if (SmtpSsl)
                    {
                        var ssl = new System.Net.Security.SslStream(s);
                        ssl.AuthenticateAsClient(SmtpHost);
                        s = ssl;
                    }
                    var reader = new StreamReader(s);
                    var writer = new StreamWriter(s) { NewLine = "\r\n", AutoFlush = true };
                    if (ReadReply(reader) != 220) return false;
                    writer.WriteLine("NOOP");
                    bool ok = ReadReply(reader) == 250;
                    writer.WriteLine("QUIT");
                    return ok;
                }
            }
            catch (Exception ex)
            {
                LastErrorText = ex.ToString();
                return false;
            }
        }

        private int ReadReply(StreamReader reader)
        {
            string line;
            do
            {
                line = reader.ReadLine();
                if (line == null || line.Length < 3) { LastErrorText = "No SMTP reply"; return LastSmtpStatus = 0; }
                LastErrorText = line;
            } while (line.Length > 3 && line[3] == '-');
            int code;
            int.TryParse(line.Substring(0, 3), out code);
            return LastSmtpStatus = code;
        }
    }
}
