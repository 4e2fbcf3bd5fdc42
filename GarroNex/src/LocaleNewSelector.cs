using System;
using System.Drawing;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
    /// <summary>
    /// Asks for the name of a new locale and the existing locale it is copied from. Written from
    /// its caller (LocalesForm), which reads NewLocale and SelectedLocale after OK.
    /// </summary>
    public class LocaleNewSelector : System.Windows.Forms.Form
    {
        private Label lblNew;
        private TextBox txtNew;
        private Label lblSource;
        private ComboBox cbSource;
        private Button btnOK;
        private Button btnCancel;

        public LocaleNewSelector()
        {
            InitializeComponent();
        }

        /// <summary>Name of the locale to create, trimmed; empty when none was typed.</summary>
        public string NewLocale
        {
            get { return txtNew.Text.Trim(); }
        }

        /// <summary>The existing locale whose texts are copied; empty when none is chosen.</summary>
        public string SelectedLocale
        {
            get { return cbSource.SelectedItem == null ? "" : cbSource.SelectedItem.ToString(); }
        }

        private void InitializeComponent()
        {
            lblNew = new Label();
            txtNew = new TextBox();
            lblSource = new Label();
            cbSource = new ComboBox();
            btnOK = new Button();
            btnCancel = new Button();
            SuspendLayout();
            lblNew.Location = new Point(12, 15);
            lblNew.Size = new Size(120, 20);
            txtNew.Location = new Point(140, 12);
            txtNew.Size = new Size(200, 22);
            lblSource.Location = new Point(12, 47);
            lblSource.Size = new Size(120, 20);
            cbSource.DropDownStyle = ComboBoxStyle.DropDownList;
            cbSource.Location = new Point(140, 44);
            cbSource.Size = new Size(200, 22);
            btnOK.DialogResult = DialogResult.OK;
            btnOK.Location = new Point(184, 82);
            btnOK.Size = new Size(75, 26);
            btnOK.Text = "OK";
            btnOK.Click += new EventHandler(btnOK_Click);
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.Location = new Point(265, 82);
            btnCancel.Size = new Size(75, 26);
            Controls.AddRange(new Control[] { lblNew, txtNew, lblSource, cbSource, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(354, 120);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = false;
            MaximizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Name = "LocaleNewSelector";
            Load += new EventHandler(LocaleNewSelector_Load);
            ResumeLayout(false);
            PerformLayout();
        }

        private void LocaleNewSelector_Load(object sender, EventArgs e)
        {
            Text = Util._ControlText.GetLocalizedText("Locale");
            lblNew.Text = Util._ControlText.GetLocalizedText("NewLocale");
            lblSource.Text = Util._ControlText.GetLocalizedText("CopyFrom");
            btnCancel.Text = Util._ControlText.GetLocalizedText("Cancel");
            foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
                cbSource.Items.Add(l.Locale);
            if (cbSource.Items.Count > 0)
                cbSource.SelectedIndex = 0;
        }

        // A name that is already a locale would copy over an existing one; the dialog stays open.
        private void btnOK_Click(object sender, EventArgs e)
        {
            if (NewLocale != "" && cbSource.Items.Contains(NewLocale))
            {
                MessageBox.Show(Util._ControlText.GetLocalizedText("LocaleExists"));
                DialogResult = DialogResult.None;
            }
        }
    }
}
