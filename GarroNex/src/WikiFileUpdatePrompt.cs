/*
 * A small fixed dialog that names one file and asks whether to keep its changes. The constructor
 * stores the name, InitializeComponent lays out the label and two buttons, and the Load handler
 * fills in the title and localized texts when the dialog is shown.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace GarroNex
{
    /// <summary>
    /// Shown while an attached file is open in its own program: OK stores the edited file back in
    /// the database, Cancel leaves the stored copy as it was. Written from its caller
    /// (Util.OpenAyaFileAndUpdateWhenClosed), which passes the file's name.
    /// </summary>
    public class WikiFileUpdatePrompt : System.Windows.Forms.Form
    {
        private Label lblMessage;
        private Button btnUpdate;
        private Button btnCancel;
        private string fileName;

        public WikiFileUpdatePrompt(string FileName)
        {
            fileName = FileName;
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            lblMessage = new Label();
            btnUpdate = new Button();
            btnCancel = new Button();
            SuspendLayout();
            lblMessage.Location = new Point(12, 12);
            lblMessage.Size = new Size(360, 60);
            btnUpdate.DialogResult = DialogResult.OK;
            btnUpdate.Location = new Point(196, 82);
            btnUpdate.Size = new Size(85, 26);
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.Location = new Point(287, 82);
            btnCancel.Size = new Size(85, 26);
            Controls.AddRange(new Control[] { lblMessage, btnUpdate, btnCancel });
            AcceptButton = btnUpdate;
            CancelButton = btnCancel;
            ClientSize = new Size(384, 120);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = false;
            MaximizeBox = false;
            TopMost = true;
            StartPosition = FormStartPosition.CenterScreen;
            Name = "WikiFileUpdatePrompt";
            Load += new EventHandler(WikiFileUpdatePrompt_Load);
            ResumeLayout(false);
        }

        private void WikiFileUpdatePrompt_Load(object sender, EventArgs e)
        {
            Text = fileName;
            // Two line breaks leave a blank line between the file name and the localized prompt.
            lblMessage.Text = fileName + "\r\n\r\n" + Util._ControlText.GetLocalizedText("WikiFileUpdatePrompt");
            btnUpdate.Text = Util._ControlText.GetLocalizedText("Update");
            btnCancel.Text = Util._ControlText.GetLocalizedText("Cancel");
        }
    }
}
