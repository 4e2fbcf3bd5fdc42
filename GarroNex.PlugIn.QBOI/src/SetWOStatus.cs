/*
 * A SetBase dialog for choosing a work order status. The choices come from a GenericNVList, and a
 * placeholder item holding Guid.Empty comes first. Before showing the form, the caller sets
 * SelectedStatus as the preselection and PreStatus to choose the placeholder wording. The Load
 * handler builds the item list and selects the matching status. After OK, SelectedStatus returns
 * the Guid of the chosen item, which is Guid.Empty when the placeholder was kept.
 */
using System;
using System.ComponentModel;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using CSLA;

namespace GarroNex.PlugIn.QBOI
{
    public class SetWOStatus : GarroNex.PlugIn.QBOI.SetBase
    {
        private UltraComboEditor cboWOStatus;

        private UltraLabel lblWOStatus;

        private IContainer components;

        /// <summary>
        /// Preselection requested by the caller. It is only compared during Load, so setting it
        /// later has no effect on the list.
        /// </summary>
        private Guid newWOStatusId = Guid.Empty;

        /// <summary>
        /// Chooses which placeholder label Load adds: the status-change wording when true, the
        /// plain no-status wording when false.
        /// </summary>
        private bool showErrorAsPlugInPre= true;

        public SetWOStatus()
        {
            this.InitializeComponent();
            return;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.cboWOStatus = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lblWOStatus = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize)(this.cboWOStatus)).BeginInit();
            this.SuspendLayout();
            this.cboWOStatus.LimitToList = true;
            ((System.Windows.Forms.Control)(this.cboWOStatus)).Location = new System.Drawing.Point(32, 312);
            ((System.Windows.Forms.Control)(this.cboWOStatus)).Name = new string(new char[] { 'c',
                    'b',
                    'o',
                    'W',
                    'O',
                    'S',
                    't',
                    'a',
                    't',
                    'u',
                    's' });
            ((System.Windows.Forms.Control)(this.cboWOStatus)).Size = new System.Drawing.Size(557, 24);
            this.cboWOStatus.TabIndex = 29;
            ((System.Windows.Forms.Control)(this.lblWOStatus)).Location = new System.Drawing.Point(32, 293);
            ((System.Windows.Forms.Control)(this.lblWOStatus)).Name = new string(new char[] { 'l',
                    'b',
                    'l',
                    'W',
                    'O',
                    'S',
                    't',
                    'a',
                    't',
                    'u',
                    's' });
            ((System.Windows.Forms.Control)(this.lblWOStatus)).Size = new System.Drawing.Size(557, 19);
            this.lblWOStatus.TabIndex = 30;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(637, 408);
            this.Controls.Add(this.lblWOStatus);
            this.Controls.Add(this.cboWOStatus);
            this.Name = new string(new char[] { 'S',
                    'e',
                    't',
                    'W',
                    'O',
                    'S',
                    't',
                    'a',
                    't',
                    'u',
                    's' });
            this.ShowInTaskbar = true;
            this.Text = "";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.SetWOStatus_Closing);
            this.Load += new System.EventHandler(this.SetWOStatus_Load);
            this.Controls.SetChildIndex(this.cboWOStatus, 0);
            this.Controls.SetChildIndex(this.lblWOStatus, 0);
            ((System.ComponentModel.ISupportInitialize)(this.cboWOStatus)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// The getter's cast to Guid holds because Load adds every item, including the placeholder,
        /// with a Guid value. The setter only records the preselection.
        /// </summary>
        public Guid SelectedStatus
        {
            get
            {
                return (Guid)this.cboWOStatus.SelectedItem.DataValue;
            }
            set
            {
                this.newWOStatusId = value;
            }
        }

        /// <summary>
        /// Set-only, and it must be assigned before Load runs to change the placeholder text.
        /// </summary>
        public bool PreStatus
        {
            set
            {
                this.showErrorAsPlugInPre = value;
            }
        }

        private void SetWOStatus_Load(object sender, EventArgs e)
        {
            // The label text goes through the localization lookup, with the English phrase as the
            // key.
            this.lblWOStatus.Text = Util.LocaleText.GetLocalizedText(new string(new char[] {
                    'D',
                    'e',
                    'f',
                    'a',
                    'u',
                    'l',
                    't',
                    ' ',
                    'S',
                    'e',
                    't',
                    't',
                    'i',
                    'n',
                    'g',
                    's',
                    '.',
                    '.',
                    '.',
                    ' ',
                    'W',
                    'o',
                    'r',
                    'k',
                    ' ',
                    'O',
                    'r',
                    'd',
                    'e',
                    'r',
                    ' ',
                    'S',
                    't',
                    'a',
                    't',
                    'u',
                    's',
                    ':'
                }));
            // Reads the status list from the named table, using the id and name columns. The
            // entries are later enumerated as key/value pairs through BindableList.
            GenericNVList status = GenericNVList.GetList("aWorkorderStatus", "aID", "aName", true, false, false);
            // The placeholder is added first and selected. It stays selected unless some listed id
            // equals newWOStatusId, so the default Guid.Empty normally leaves it in place.
            if (showErrorAsPlugInPre)
            {
                this.cboWOStatus.SelectedItem = cboWOStatus.Items.Add(Guid.Empty, new string(new char[]{'<',
                                                                                                               'n',
                                                                                                               'o',
                                                                                                               ' ',
                                                                                                               'S',
                                                                                                               't',
                                                                                                               'a',
                                                                                                               't',
                                                                                                               'u',
                                                                                                               's',
                                                                                                               ' ',
                                                                                                               'C',
                                                                                                               'h',
                                                                                                               'a',
                                                                                                               'n',
                                                                                                               'g',
                                                                                                               'e',
                                                                                                               '>' }));
            }
            else
            {
                this.cboWOStatus.SelectedItem = cboWOStatus.Items.Add(Guid.Empty, new string(new char[]{'<',
                                                                                                               'n',
                                                                                                               'o',
                                                                                                               ' ',
                                                                                                               'S',
                                                                                                               't',
                                                                                                               'a',
                                                                                                               't',
                                                                                                               'u',                                                                                                                                         's',
                                                                                                               '>' } ) );
            }
            // Each key is turned into text and parsed as a Guid, so a key that is not in Guid
            // format throws FormatException here. For example, if newWOStatusId equals the third
            // entry's id, that item replaces the placeholder as the selection. If several entries
            // match, the last one added wins.
            foreach (System.Collections.DictionaryEntry o in status.BindableList)
            {
                Guid id = new Guid(o.Key.ToString());
                Infragistics.Win.ValueListItem i = cboWOStatus.Items.Add(id, o.Value.ToString());
                if (newWOStatusId== id)
                    cboWOStatus.SelectedItem = i;
            }
        }

        private void SetWOStatus_Closing(object sender, CancelEventArgs e)
        {
        }

        /// <summary>
        /// Same close path as the other Set dialogs: the closing is marked handled and the result
        /// is OK.
        /// </summary>
        public override void btnOK_Click(object sender, EventArgs e)
        {
            base.ClosingHandled = true;
            base.DialogResult = System.Windows.Forms.DialogResult.OK;
            base.Close();
            return;
        }
	}
}
