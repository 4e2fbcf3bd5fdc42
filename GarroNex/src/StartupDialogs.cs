using System;
using System.Drawing;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
    /// <summary>
    /// A small modal notice: a read-only text and an OK button. Base of the program's licence
    /// notices and its About box.
    /// </summary>
    public class NoticeDialog : Form
    {
        protected TextBox textMessage;
        protected Button buttonOK;

        public NoticeDialog(string caption, string message)
        {
            this.textMessage = new TextBox();
            this.textMessage.Multiline = true;
            this.textMessage.ReadOnly = true;
            this.textMessage.ScrollBars = ScrollBars.Vertical;
            this.textMessage.Dock = DockStyle.Fill;
            this.textMessage.Text = message;
            this.buttonOK = new Button();
            this.buttonOK.Text = Util._ControlText != null ? Util._ControlText.GetLocalizedText("OK") : "OK";
            this.buttonOK.DialogResult = DialogResult.OK;
            this.buttonOK.Dock = DockStyle.Bottom;
            this.Controls.Add(this.textMessage);
            this.Controls.Add(this.buttonOK);
            this.AcceptButton = this.buttonOK;
            this.CancelButton = this.buttonOK;
            this.ClientSize = new Size(420, 260);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = caption;
            this.Icon = GarroNex.Properties.Resources.GarroNex5;
        }

        protected static string LT(string key)
        {
            return Util._ControlText != null ? Util._ControlText.GetLocalizedText(key) : key;
        }
    }

    /// <summary>Shown at start when the trial has expired or the database is locked out.</summary>
    public class TrialExpired : NoticeDialog
    {
        public TrialExpired()
            : base(LT("UI.Label.TrialExpired"), LT("UI.Label.TrialExpired") + "\r\n\r\n" + AyaBizUtils.View())
        {
        }
    }

    /// <summary>Shown at start when the trial will soon expire or the database will soon lock out.</summary>
    public class TrialExpire : NoticeDialog
    {
        public TrialExpire()
            : base(LT("UI.Label.TrialWillExpire"), LT("UI.Label.TrialWillExpire") + "\r\n\r\n" + AyaBizUtils.View())
        {
        }
    }

    /// <summary>Shown at start when the support subscription has expired or soon will.</summary>
    public class SubStatus : NoticeDialog
    {
        public SubStatus()
            : base(LT("UI.Label.SubscriptionStatus"),
                  LT(AyaBizUtils.SubscriptionExpired ? "UI.Label.SubscriptionExpired" : "UI.Label.SubscriptionExpirationImminent")
                  + "\r\n\r\n" + AyaBizUtils.View())
        {
        }
    }

    /// <summary>The About box: program version, the licence as the database holds it, and the loaded plug-ins.</summary>
    public class About : NoticeDialog
    {
        public About()
            : base(LT("UI.Menu.About"),
                  "GarroNex " + AyaBizUtils.DisplayVersion(System.Reflection.Assembly.GetExecutingAssembly().GetName().Version)
                  + "\r\n\r\n" + AyaBizUtils.View() + "\r\n\r\n" + Util.PluginsList())
        {
        }
    }

    /// <summary>
    /// The licence form's "fetch key" dialog. Keys come from the vendor's licence service, which
    /// is not part of this program, so the dialog tells the user to enter a key by hand.
    /// </summary>
    public class GlobalFetchKey : NoticeDialog
    {
        public GlobalFetchKey()
            : base(LT("UI.Command.FetchKey"), LT("UI.Label.FetchKeyNotAvailable"))
        {
        }
    }
}
