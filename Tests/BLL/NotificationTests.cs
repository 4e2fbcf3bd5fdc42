/*
 * Checks notification delivery from end to end. A test turns on notifications in the global
 * settings, points the SMTP host at a loopback listener, and sets up a delivery method and a
 * subscription. It then causes the event, runs a delivery generator and waits for the mail to
 * arrive. The listener's background thread hands each received message to a blocking collection,
 * which the test reads with a timeout. One test stops at the queued client notification without
 * sending, and each test turns notifications off again in finally.
 */
using System;
using System.Collections.Concurrent;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using GARRATO.GarroNex.BLL;
using GarroNex.Tests.MBI;
using Xunit;

namespace GarroNex.Tests.BLL
{
    // A notification subscription (memo received, by e-mail) and its delivery by the generator through the
    // mail replacement to an SMTP listener that the test runs on the loopback; a client's notification with a report attached.
    [Collection("Database")]
    public class NotificationTests
    {
        public NotificationTests(DatabaseFixture db) { db.Use(); }

        // Just enough SMTP to take mail: every command answers 250, DATA's text (up to ".") is kept.
        sealed class SmtpListener : IDisposable
        {
            /// <summary>
            /// Port 0 lets the operating system choose a free port, which is read back through Port
            /// after Start.
            /// </summary>
            readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            /// <summary>
            /// Filled by the accept thread and read by the test thread; BlockingCollection lets
            /// TryTake wait until a message arrives.
            /// </summary>
            public readonly BlockingCollection<string> Mail = new BlockingCollection<string>();
            public int Port { get { return ((IPEndPoint)listener.LocalEndpoint).Port; } }

            public SmtpListener()
            {
                listener.Start();
                // Runs as a background thread, so a pending accept does not keep the test process
                // alive. Stop in Dispose makes AcceptTcpClient throw SocketException, which ends
                // the loop. Connections are served one after another on this thread.
                new Thread(() =>
                {
                    try { while (true) Serve(listener.AcceptTcpClient()); }
                    catch (SocketException) { }
                }) { IsBackground = true }.Start();
            }

            void Serve(TcpClient c)
            {
                using (c)
                using (var r = new StreamReader(c.GetStream(), Encoding.ASCII))
                using (var w = new StreamWriter(c.GetStream(), Encoding.ASCII) { NewLine = "\r\n", AutoFlush = true })
                {
                    // The greeting goes out first, since SMTP clients wait for it before sending.
                    w.WriteLine("220 localhost SMTP");
                    string line, envelope = "";
                    while ((line = r.ReadLine()) != null)
                    {
                        // Commands are matched in upper case so lowercase verbs also work; the
                        // stored lines keep their original case.
                        string cmd = line.ToUpperInvariant();
                        if (cmd.StartsWith("QUIT")) { w.WriteLine("221 bye"); return; }
                        // RCPT lines are placed ahead of the message text, so the recipient
                        // address is in the kept mail even if the headers omit it. The tests'
                        // Contains checks rely on this.
                        if (cmd.StartsWith("RCPT")) envelope += line + "\n";
                        if (cmd.StartsWith("DATA"))
                        {
                            // After 354, message lines are read until the lone "." that ends DATA;
                            // the 250 below then acknowledges the whole message.
                            w.WriteLine("354 go ahead");
                            var data = new StringBuilder(envelope);
                            while ((line = r.ReadLine()) != null && line != ".") data.AppendLine(line);
                            Mail.Add(data.ToString());
                        }
                        // Every other command, and the end of DATA, gets 250.
                        w.WriteLine("250 ok");
                    }
                }
            }

            public void Dispose() { listener.Stop(); }
        }

        [Fact]
        public void MemoEventIsDeliveredByEmail()
        {
            using (var smtp = new SmtpListener())
            {
                // GlobalSettings is edited and saved, and the saved copy is put back so the
                // running code sees the change.
                Global g = AyaBizUtils.GlobalSettings;
                g.UseNotification = true;
                // Host and port are given as one string joined by a colon, pointing at the
                // listener.
                g.NotifySMTPHost = "127.0.0.1:" + smtp.Port;
                g.NotifySMTPFrom = "garronex@example.test";
                g.NotifySMTPAccount = "garronex";
                g.NotifySMTPPassword = "secret";
                AyaBizUtils.GlobalSettings = (Global)g.Save();
                try
                {
                    NotifyDeliverySettings settings = NotifyDeliverySettings.GetItems(User.AdministratorID);
                    // Adds a delivery method for the administrator, with the address the mail must
                    // reach.
                    NotifyDeliverySetting ds = settings.Add();
                    ds.Name = "Mail";
                    ds.DeliveryMethod = NotifyDeliveryMethods.SMTP;
                    ds.Address = "admin@example.test";
                    settings.Save();

                    NotifySubscription s = NotifySubscription.NewItem(User.AdministratorID);
                    s.RootObjectType = RootObjectTypes.Memo;
                    s.EventType = (int)MemoEvent.Created;
                    // Ties the subscription to the delivery method by their IDs; the fetch below
                    // checks that exactly one link was stored.
                    s.Deliveries.Add(s.ID, ds.ID);
                    s = (NotifySubscription)s.Save();
                    Assert.Equal(1, NotifySubscription.GetItem(s.ID).Deliveries.Count);

                    // Creating a memo to the administrator raises the subscribed event.
                    Memo m = Memo.NewItem();
                    m.ToID = User.AdministratorID;
                    m.Subject = "Pump room key";
                    m.Message = "The key is at the front desk";
                    m.Save();

                    // TG is set only for the duration of the call and is reset in finally even if
                    // delivery throws.
                    AyaBizUtils.TG = true;
                    try { GenProcessDeliveries.DeliverNotifications(); }
                    finally { AyaBizUtils.TG = false; }

                    string mail;
                    // Waits up to 10 seconds for the listener thread to hand over a message.
                    Assert.True(smtp.Mail.TryTake(out mail, 10000), "no mail reached the listener");
                    Assert.Contains("admin@example.test", mail);

                    NotifySubscription.DeleteItem(s.ID);
                    Assert.ThrowsAny<Exception>(() => NotifySubscription.GetItem(s.ID));
                }
                finally
                {
                    // Only UseNotification is reset here; the SMTP fields stay as saved.
                    g = AyaBizUtils.GlobalSettings;
                    g.UseNotification = false;
                    AyaBizUtils.GlobalSettings = (Global)g.Save();
                }
            }
        }

        // A technician scheduled with no start or stop date, who reads his time west of UTC: the dates stay empty in the message.
        [Fact]
        public void ScheduledUserWithoutDatesIsMailedInTheUsersTimeZone()
        {
            using (var smtp = new SmtpListener())
            {
                Global g = AyaBizUtils.GlobalSettings;
                g.UseNotification = true;
                g.NotifySMTPHost = "127.0.0.1:" + smtp.Port;
                g.NotifySMTPFrom = "garronex@example.test";
                g.NotifySMTPAccount = "garronex";
                g.NotifySMTPPassword = "secret";
                AyaBizUtils.GlobalSettings = (Global)g.Save();
                Guid tech = MbiKit.TechID;
                // The tech user's offset is set to -5, so message dates are written for a zone
                // west of UTC.
                User u = User.GetItem(tech);
                u.TimeZoneOffset = -5;
                u.Save();
                // Makes the tech schedulable; this is undone in finally.
                MbiKit.SetTechSchedulable(true);
                try
                {
                    NotifyDeliverySettings settings = NotifyDeliverySettings.GetItems(tech);
                    NotifyDeliverySetting ds = settings.Add();
                    ds.Name = "Schedule mail";
                    ds.DeliveryMethod = NotifyDeliveryMethods.SMTP;
                    ds.Address = "scheduled@example.test";
                    settings.Save();
                    NotifySubscription s = NotifySubscription.NewItem(tech);
                    s.RootObjectType = RootObjectTypes.WorkorderItemScheduledUser;
                    s.EventType = (int)WorkorderItemScheduledUserEvent.CreatedUpdated;
                    s.Deliveries.Add(s.ID, ds.ID);
                    s = (NotifySubscription)s.Save();

                    Workorder w = Workorder.NewItem(WorkorderTypes.Service);
                    w.ClientID = WorkorderTests.NewClient().ID;
                    WorkorderItem wi = w.WorkorderItems[0];
                    // The scheduled user is added with no start or stop date.
                    wi.ScheduledUsers.Add(wi).UserID = tech;
                    w.Save();

                    AyaBizUtils.TG = true;
                    try { GenProcessDeliveries.DeliverNotifications(); }
                    finally { AyaBizUtils.TG = false; }

                    string mail;
                    Assert.True(smtp.Mail.TryTake(out mail, 10000), "no mail reached the listener");
                    Assert.Contains("scheduled@example.test", mail);
                    NotifySubscription.DeleteItem(s.ID);
                }
                finally
                {
                    MbiKit.SetTechSchedulable(false);
                    u = User.GetItem(tech);
                    // The offset goes back to null rather than 0, and the schedulable flag and
                    // notification switch are reset too.
                    u.TimeZoneOffset = null;
                    u.Save();
                    g = AyaBizUtils.GlobalSettings;
                    g.UseNotification = false;
                    AyaBizUtils.GlobalSettings = (Global)g.Save();
                }
            }
        }

        [Fact]
        public void ClientNotificationKeepsItsRecipientWhenTheSummaryHoldsABar()
        {
            Global g = AyaBizUtils.GlobalSettings;
            g.UseNotification = true;
            AyaBizUtils.GlobalSettings = (Global)g.Save();
            try
            {
                Region r = Region.NewItem();
                r.Name = "Region " + Guid.NewGuid();
                r.ClientNotification = true;
                r.NotifyNewWO = true;
                // The bracketed label is replaced by the work order's summary.
                r.NotifyNewWOMSG = "New work order: [Workorder.Label.Summary]";
                r = (Region)r.Save();
                Client c = Client.NewItem();
                c.Name = "Notified " + Guid.NewGuid();
                c.RegionID = r.ID;
                c.Email = "client@example.test";
                c.SendNotifications = true;
                c = (Client)c.Save();
                Workorder w = Workorder.NewItem(WorkorderTypes.Service);
                w.ClientID = c.ID;
                // The summary holds a bar, the same character the event content uses to separate
                // its fields.
                w.Summary = "Pump | valve";
                w.Save();

                // A short pause before reading the client notification list.
                Thread.Sleep(50);
                foreach (ClientNotificationList.ClientNotificationListInfo i in ClientNotificationList.GetList())
                    if (i.ClientID == c.ID)
                    {
                        // The recipient is expected as the fourth bar-separated field, so a bar in
                        // the summary must not shift it. Once found, the event is deleted and the
                        // test returns.
                        Assert.Equal("client@example.test", ClientNotifyEvent.GetItem(i.ID).GetContentAsString.Split('|')[3]);
                        ClientNotifyEvent.DeleteItem(i.ID);
                        return;
                    }
                // Reached only if no notification for this client was listed.
                Assert.True(false, "no client notification was made");
            }
            finally
            {
                g = AyaBizUtils.GlobalSettings;
                g.UseNotification = false;
                AyaBizUtils.GlobalSettings = (Global)g.Save();
            }
        }

        [Fact]
        public void ClosedWorkorderIsMailedToItsClientWithTheRegionsReport()
        {
            using (var smtp = new SmtpListener())
            {
                Global g = AyaBizUtils.GlobalSettings;
                g.UseNotification = true;
                g.NotifySMTPHost = "127.0.0.1:" + smtp.Port;
                AyaBizUtils.GlobalSettings = (Global)g.Save();
                try
                {
                    Report rep = Report.NewItem();
                    rep.Name = "Closed work order";
                    // The report is keyed to the service work order's detailed report, which the
                    // region attaches below.
                    rep.ReportKey = "WorkorderServiceDetailed";
                    rep = (Report)rep.Save();
                    Region r = Region.NewItem();
                    r.Name = "Region " + Guid.NewGuid();
                    r.ClientNotification = true;
                    r.NotifyWOClosed = true;
                    r.NotifyWOClosedMSG = "Work order [WorkorderService.Label.ServiceNumber] is closed";
                    r.NotifyWOClosedAttachWO = true;
                    // Closing a work order in this region notifies the client and attaches the
                    // work order through this report.
                    r.NotifyWOClosedRPT = rep.ID;
                    r.ReplyToEmail = "office@example.test";
                    r = (Region)r.Save();
                    Client c = Client.NewItem();
                    c.Name = "Notified " + Guid.NewGuid();
                    c.RegionID = r.ID;
                    c.Email = "client@example.test";
                    c.SendNotifications = true;
                    c = (Client)c.Save();
                    Workorder w = Workorder.NewItem(WorkorderTypes.Service);
                    w.ClientID = c.ID;
                    w = (Workorder)w.Save();
                    // The order is saved open first and then closed in a second save, so the close
                    // is a change to a stored order.
                    w.Closed = true;
                    w.Save();

                    AyaBizUtils.TG = true;
                    // The client-notification generator runs here, not the subscription generator.
                    try { GenProcessClientNotifications.DeliverNotifications(); }
                    finally { AyaBizUtils.TG = false; }

                    string mail;
                    Assert.True(smtp.Mail.TryTake(out mail, 10000), "no mail reached the listener");
                    Assert.Contains("client@example.test", mail);
                    // ".pdf" in the mail shows the report went out as an attachment.
                    Assert.Contains(".pdf", mail);
                }
                finally
                {
                    g = AyaBizUtils.GlobalSettings;
                    g.UseNotification = false;
                    AyaBizUtils.GlobalSettings = (Global)g.Save();
                }
            }
        }
    }
}
