/*
 * Shows a dialog that lists a grid band's columns with check boxes and turns the choices into
 * column visibility. The caller fills HideColumns and sets BandToEdit before showing the form,
 * because the Load handler reads both once. Load skips excluded and private keys and records each
 * listed column in order. OK writes the check states back by index, and Cancel changes nothing.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;

namespace GarroNex
{
    /// <summary>
    /// Lets the user choose which columns of a grid band are shown. Written from its callers: they
    /// list the columns that must never be offered in HideColumns and hand over the band.
    /// </summary>
    public class UtilGridColumnSelector : System.Windows.Forms.Form
    {
        private CheckedListBox lbColumns;
        private Button btnOK;
        private Button btnCancel;

        /// <summary>Keys of the columns left out of the list.</summary>
        public Dictionary<string, int> HideColumns = new Dictionary<string, int>();

        /// <summary>The band whose columns are shown or hidden.</summary>
        public UltraGridBand BandToEdit;

        /// <summary>
        /// Runs parallel to lbColumns.Items: entry i is the column behind list item i, so
        /// btnOK_Click can match check states by index.
        /// </summary>
        private readonly List<UltraGridColumn> listed = new List<UltraGridColumn>();

        public UtilGridColumnSelector()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            lbColumns = new CheckedListBox();
            btnOK = new Button();
            btnCancel = new Button();
            SuspendLayout();
            lbColumns.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lbColumns.CheckOnClick = true;
            lbColumns.Location = new Point(12, 12);
            lbColumns.Size = new Size(260, 300);
            btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnOK.DialogResult = DialogResult.OK;
            btnOK.Location = new Point(116, 322);
            btnOK.Size = new Size(75, 26);
            btnOK.Text = "OK";
            btnOK.Click += new EventHandler(btnOK_Click);
            btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.Location = new Point(197, 322);
            btnCancel.Size = new Size(75, 26);
            Controls.Add(lbColumns);
            Controls.Add(btnOK);
            Controls.Add(btnCancel);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(284, 360);
            MinimizeBox = false;
            MaximizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Name = "UtilGridColumnSelector";
            Load += new EventHandler(UtilGridColumnSelector_Load);
            ResumeLayout(false);
        }

        private void UtilGridColumnSelector_Load(object sender, EventArgs e)
        {
            // Util._ControlText is dereferenced here, so it must be set before the dialog loads.
            Text = Util._ControlText.GetLocalizedText("Columns");
            btnCancel.Text = Util._ControlText.GetLocalizedText("Cancel");
            // With no band the list stays empty, and OK then changes nothing.
            if (BandToEdit == null)
                return;
            foreach (UltraGridColumn col in BandToEdit.Columns)
            {
                // System columns and the ones the caller keeps out are never offered.
                if (HideColumns.ContainsKey(col.Key))
                    continue;
                if (Util.PrivateColumns != null && Util.PrivateColumns.Contains(col.Key))
                    continue;
                listed.Add(col);
                string caption = col.Header.Caption;
                // The item shows the key when the caption is null or empty, and starts checked
                // when the column is visible.
                lbColumns.Items.Add(string.IsNullOrEmpty(caption) ? col.Key : caption, !col.Hidden);
            }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            for (int i = 0; i < listed.Count; i++)
                listed[i].Hidden = !lbColumns.GetItemChecked(i);
        }
    }
}
