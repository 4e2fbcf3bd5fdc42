/*
 * Shows a read-only dialog of who created and who last changed a record, and when. The constructor
 * stores two user ids and two ready-made time strings, then InitializeComponent builds four label
 * and text box rows and an OK button. The Load handler fills the labels with localized text and
 * the boxes with user names looked up from the ids. OK is both the accept and the cancel button,
 * so Enter and Escape both close with DialogResult.OK.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
    /// <summary>
    /// Shows who created and who last changed a record, and when. Written from its callers, which
    /// pass a record's Creator, Modifier, Created and Modified values.
    /// </summary>
    public class RecordHistoryForm : System.Windows.Forms.Form
    {
        private Label lblCreatedBy;
        private Label lblCreated;
        private Label lblModifiedBy;
        private Label lblModified;
        private TextBox txtCreatedBy;
        private TextBox txtCreated;
        private TextBox txtModifiedBy;
        private TextBox txtModified;
        private Button btnOK;

        private Guid creator;
        private Guid modifier;
        private string created;
        private string modified;

        public RecordHistoryForm(Guid Creator, Guid Modifier, string Created, string Modified)
        {
            creator = Creator;
            modifier = Modifier;
            created = Created;
            modified = Modified;
            InitializeComponent();
        }

        /// <summary>
        /// Rows step 30 pixels down, with each box set 3 pixels above its label; for example the
        /// third row (i = 2) puts the label at y 75 and the box at y 72.
        /// </summary>
        private void InitializeComponent()
        {
            lblCreatedBy = new Label();
            lblCreated = new Label();
            lblModifiedBy = new Label();
            lblModified = new Label();
            txtCreatedBy = new TextBox();
            txtCreated = new TextBox();
            txtModifiedBy = new TextBox();
            txtModified = new TextBox();
            btnOK = new Button();
            SuspendLayout();
            Label[] labels = { lblCreatedBy, lblCreated, lblModifiedBy, lblModified };
            TextBox[] boxes = { txtCreatedBy, txtCreated, txtModifiedBy, txtModified };
            for (int i = 0; i < labels.Length; i++)
            {
                labels[i].Location = new Point(12, 15 + i * 30);
                labels[i].Size = new Size(120, 20);
                boxes[i].Location = new Point(140, 12 + i * 30);
                boxes[i].Size = new Size(220, 22);
                boxes[i].ReadOnly = true;
                Controls.Add(labels[i]);
                Controls.Add(boxes[i]);
            }
            btnOK.DialogResult = DialogResult.OK;
            btnOK.Location = new Point(285, 135);
            btnOK.Size = new Size(75, 26);
            btnOK.Text = "OK";
            Controls.Add(btnOK);
            AcceptButton = btnOK;
            CancelButton = btnOK;
            ClientSize = new Size(374, 172);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Name = "RecordHistoryForm";
            Load += new EventHandler(RecordHistoryForm_Load);
            ResumeLayout(false);
            PerformLayout();
        }

        private void RecordHistoryForm_Load(object sender, EventArgs e)
        {
            Text = Util._ControlText.GetLocalizedText("History");
            lblCreatedBy.Text = Util._ControlText.GetLocalizedText("Creator");
            lblCreated.Text = Util._ControlText.GetLocalizedText("Created");
            lblModifiedBy.Text = Util._ControlText.GetLocalizedText("Modifier");
            lblModified.Text = Util._ControlText.GetLocalizedText("Modified");
            txtCreatedBy.Text = UserName(creator);
            // The date strings are shown exactly as passed, with no parsing or formatting.
            txtCreated.Text = created;
            txtModifiedBy.Text = UserName(modifier);
            txtModified.Text = modified;
        }

        // A record saved before users existed, or by a user since removed, has no name to show.
        private static string UserName(Guid id)
        {
            if (id == Guid.Empty)
                return "";
            return NameFetcher.GetName(RootObjectTypes.User, id);
        }
    }
}
