/*
 * A small fixed-size dialog that collects a search text, an optional replacement text and whether
 * to replace; the caller reads the three properties once the dialog returns OK. The replacement
 * box starts disabled and follows the check box. On Load, every caption except OK is set from
 * localized text.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace GarroNex
{
    /// <summary>
    /// Find (and optionally replace) dialog of the locale text editor. Written from its caller
    /// (LocaleInfoForm), which reads FindValue, ReplaceValue and ReplaceText after OK.
    /// </summary>
    public class LocaleInfoFormSearchAndReplace : System.Windows.Forms.Form
    {
        private Label lblFind;
        private TextBox txtFind;
        private CheckBox chkReplace;
        private TextBox txtReplace;
        private Button btnOK;
        private Button btnCancel;

        public LocaleInfoFormSearchAndReplace()
        {
            InitializeComponent();
        }

        public string FindValue { get { return txtFind.Text; } }
        public string ReplaceValue { get { return txtReplace.Text; } }
        /// <summary>True to replace every match, false to only highlight them.</summary>
        public bool ReplaceText { get { return chkReplace.Checked; } }

        private void InitializeComponent()
        {
            lblFind = new Label();
            txtFind = new TextBox();
            chkReplace = new CheckBox();
            txtReplace = new TextBox();
            btnOK = new Button();
            btnCancel = new Button();
            SuspendLayout();
            lblFind.Location = new Point(12, 15);
            lblFind.Size = new Size(120, 20);
            txtFind.Location = new Point(140, 12);
            txtFind.Size = new Size(220, 22);
            chkReplace.Location = new Point(12, 45);
            chkReplace.Size = new Size(125, 22);
            chkReplace.CheckedChanged += new EventHandler(chkReplace_CheckedChanged);
            txtReplace.Enabled = false;
            txtReplace.Location = new Point(140, 44);
            txtReplace.Size = new Size(220, 22);
            btnOK.DialogResult = DialogResult.OK;
            btnOK.Location = new Point(204, 82);
            btnOK.Size = new Size(75, 26);
            btnOK.Text = "OK";
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.Location = new Point(285, 82);
            btnCancel.Size = new Size(75, 26);
            Controls.AddRange(new Control[] { lblFind, txtFind, chkReplace, txtReplace, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(374, 120);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = false;
            MaximizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Name = "LocaleInfoFormSearchAndReplace";
            Load += new EventHandler(LocaleInfoFormSearchAndReplace_Load);
            ResumeLayout(false);
            PerformLayout();
        }

        private void LocaleInfoFormSearchAndReplace_Load(object sender, EventArgs e)
        {
            Text = Util._ControlText.GetLocalizedText("Find");
            lblFind.Text = Util._ControlText.GetLocalizedText("Find");
            chkReplace.Text = Util._ControlText.GetLocalizedText("Replace");
            btnCancel.Text = Util._ControlText.GetLocalizedText("Cancel");
        }

        /// <summary>
        /// This only controls whether the replacement box can be edited: ReplaceValue still returns
        /// its text when the box is unchecked, so callers should check ReplaceText first.
        /// </summary>
        private void chkReplace_CheckedChanged(object sender, EventArgs e)
        {
            txtReplace.Enabled = chkReplace.Checked;
        }
    }
}
