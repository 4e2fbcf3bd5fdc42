// The host's message box whose text can be selected and copied, written from the plug-in's callers
// (new CopyableMessageBox(text), ShowDialog) together with the host's line-break constants
// (GarroNex.Util.Strings); the plug-in does not reference the host program.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBOI
{
    public class CopyableMessageBox : Form
    {
        private TextBox txtMessage;
        private Button btnOK;
        private Button btnCopy;

        public CopyableMessageBox(string message)
        {
            txtMessage = new TextBox();
            txtMessage.Multiline = true;
            txtMessage.ReadOnly = true;
            txtMessage.ScrollBars = ScrollBars.Both;
            txtMessage.WordWrap = true;
            txtMessage.Location = new Point(12, 12);
            txtMessage.Size = new Size(560, 300);
            txtMessage.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            // Bare line feeds are shown as line breaks.
            txtMessage.Text = (message ?? "").Replace("\r\n", "\n").Replace("\n", "\r\n");
            btnCopy = new Button();
            btnCopy.Text = "Copy";
            btnCopy.Location = new Point(396, 322);
            btnCopy.Size = new Size(85, 28);
            btnCopy.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnCopy.Click += delegate { Clipboard.SetText(txtMessage.Text.Length == 0 ? " " : txtMessage.Text); };
            btnOK = new Button();
            btnOK.Text = "OK";
            btnOK.DialogResult = DialogResult.OK;
            btnOK.Location = new Point(487, 322);
            btnOK.Size = new Size(85, 28);
            btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.Controls.AddRange(new Control[] { txtMessage, btnCopy, btnOK });
            this.AcceptButton = btnOK;
            this.CancelButton = btnOK;
            this.ClientSize = new Size(584, 362);
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "GarroNex";
            this.Name = "CopyableMessageBox";
        }
    }
}

namespace GarroNex.Util
{
    /// <summary>The host's line-break constants.</summary>
    internal static class Strings
    {
        internal const string crlf = "\r\n";
        internal const string _linebreak_ = "\n";
    }
}
