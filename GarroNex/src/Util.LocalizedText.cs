/*
 * Shows a grid where the user edits the display text of the given locale keys in the current
 * user's language. The constructor wraps each key in an item that stores its looked-up text twice:
 * once as a fixed previous value and once as an editable current value. On load, the list is bound
 * to the grid. On OK, only the items whose text changed are written into the locale's stored
 * texts, which are saved before the shared text table is reloaded. For en-US the grid is read-only
 * and OK is disabled.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using GARRATO.GarroNex.BLL;
using GARRATO.WinForm.Controls;

namespace GarroNex
{
    public class LocalizeHelperForm : Form
    {
        private List<LocalizeHelperItem> liLocalizeHelperItem;
        private string CurrentLanguage = string.Empty;

        private System.ComponentModel.IContainer components = null;
        private DataGridView dataGridView1;
        private Button buttonCancel;
        private Button buttonOK;
        private HelpProvider helpProvider1;

        public LocalizeHelperForm(List<string> SelectedLocaleKeys)
        {
            InitializeComponent();
            this.CurrentLanguage = User.CurrentUserLanguage;

            var li = new List<LocalizeHelperItem>(SelectedLocaleKeys.Count);
            foreach (var key in SelectedLocaleKeys)
                li.Add(new LocalizeHelperItem(key));

            // Rows are ordered by the current localized text, not by key, so the grid lists the
            // texts alphabetically.
            this.liLocalizeHelperItem = li.OrderBy(x => x.current).ToList();
        }

        private void LocalizeHelperForm_Load(Object sender, EventArgs e)
        {
            this.helpProvider1.HelpNamespace = Util.BaseHelpUrl + @"LocalizationHelp.html";

            this.Icon = A.B.Localization16icon;
            Text = Util._ControlText.GetLocalizedText(@"222－GarroNex Localization Helper") + " v" + User.CurrentUserLanguage;

            dataGridView1.DataSource = liLocalizeHelperItem;
            // Binding creates columns from the item properties: key and IsChanged are hidden by
            // Browsable(false), and previous is read-only, so only current stays editable.
            dataGridView1.Columns["previous"].DefaultCellStyle.ForeColor = SystemColors.GrayText;
            dataGridView1.ColumnHeadersVisible = false;
            if (this.CurrentLanguage == "en-US")
            {
                Util.PromptWithIconOKOnlyFromLocaleKey("Can not localize English(US).  En-US is the default GarroNex language, all missing translation should give an non-localized test next time GarroNex program started", MessageBoxIcon.Error);
                dataGridView1.ReadOnly = true;
                buttonOK.Enabled = false;
            }

        }

        private void buttonOK_Click(Object sender, EventArgs e)
        {
            bool isChanged = false;

            // Checking for any change first means an untouched dialog never loads, saves or
            // reloads the locale texts.
            foreach (var item in liLocalizeHelperItem)
                if (item.IsChanged)
                {
                    isChanged = true;
                    break;
                }

            if (isChanged)
            {
                LocalizedTexts lts = LocalizedTexts.GetItemsForLocale(this.CurrentLanguage);
                foreach (var item in liLocalizeHelperItem)
                {
                    if (item.IsChanged)
                    {
                        // Every stored entry whose key matches is updated; a changed key with no
                        // stored entry is not added.
                        foreach (LocalizedText lt in lts)
                            if (lt.Key == item.key)
                            {
                                lt.DisplayText = item.current;
                            }
                    }
                }
                lts.Save();
                // Replacing the shared table lets later GetLocalizedText calls return the saved
                // texts.
                Util._ControlText = LocalizedTextTable.Load(this.CurrentLanguage);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.dataGridView1 = new DataGridView();
            this.buttonCancel = new Button();
            this.buttonOK = new Button();
            this.helpProvider1 = new HelpProvider();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            this.SuspendLayout();
            // 
            // dataGridView1
            // 
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            this.dataGridView1.AllowUserToResizeRows = false;
            this.dataGridView1.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom)
                        | AnchorStyles.Left)
                        | AnchorStyles.Right)));
            this.dataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;
            this.dataGridView1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView1.Location = new Point(12, 12);
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.Size = new Size(600, 364);
            this.dataGridView1.TabIndex = 0;
            // 
            // buttonCancel
            // 
            this.buttonCancel.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
            this.buttonCancel.DialogResult = DialogResult.Cancel;
            this.buttonCancel.Image = A.B.Cancel24;
            this.buttonCancel.Location = new Point(12, 395);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new Size(75, 35);
            this.buttonCancel.TabIndex = 7;
            // 
            // buttonOK
            // 
            this.buttonOK.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
            this.buttonOK.DialogResult = DialogResult.OK;
            this.buttonOK.Image = A.B.OK24;
            this.buttonOK.Location = new Point(537, 395);
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Size = new Size(75, 35);
            this.buttonOK.TabIndex = 8;
            this.buttonOK.Click += new EventHandler(this.buttonOK_Click);
            // 
            // LocalizeHelperForm
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(624, 442);
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.buttonOK);
            this.Controls.Add(this.dataGridView1);
            this.Name = "LocalizeHelperForm";
            this.TopMost = true;
            this.Load += new EventHandler(this.LocalizeHelperForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            this.ResumeLayout(false);
        }

        #region class LocalizeHelperItem
        public class LocalizeHelperItem
        {
            public LocalizeHelperItem(string Key)
            {
                this.key = Key;
                // Both values come from the same lookup, so IsChanged starts false.
                this.previous = this.current = Util._ControlText.GetLocalizedText(Key);
            }

            [Browsable(false)]
            public string key { get; set; }

            [System.ComponentModel.ReadOnly(true)]
            public string previous { get; set; }
            public string current { get; set; }

            [Browsable(false)]
            public bool IsChanged
            {
                get
                {
                    // Uses ordinal value comparison, so text edited back to its original value
                    // counts as unchanged.
                    return previous != current;
                }
            }
        }
        #endregion class LocalizeHelperItem

    }
}
