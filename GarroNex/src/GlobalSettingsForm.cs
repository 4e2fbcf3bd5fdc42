using System;
using System.Drawing;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
    /// <summary>
    /// The global settings screen shown in the main window's administration group. Written from
    /// its caller (Form1), which hosts it in the main panel and hands it Util.GlobalSettings; the
    /// settings object marks what is not to be edited as not browsable, so its properties are
    /// edited in a property grid and saved back as one record.
    /// </summary>
    public class GlobalSettingsForm : System.Windows.Forms.Form
    {
        private ToolStrip toolStrip;
        private ToolStripButton btnSave;
        private ToolStripButton btnUndo;
        private PropertyGrid propertyGrid;
        private ErrorProvider errorProvider;
        private Global globalSettings;

        public GlobalSettingsForm()
        {
            InitializeComponent();
        }

        /// <summary>The settings record to edit; set before the form is shown.</summary>
        public Global GlobalSettingToEdit
        {
            get { return globalSettings; }
            set
            {
                globalSettings = value;
                if (propertyGrid != null)
                    propertyGrid.SelectedObject = value;
            }
        }

        private void InitializeComponent()
        {
            toolStrip = new ToolStrip();
            btnSave = new ToolStripButton();
            btnUndo = new ToolStripButton();
            propertyGrid = new PropertyGrid();
            errorProvider = new ErrorProvider();
            SuspendLayout();
            btnSave.Name = "btnSave";
            btnSave.Text = "Save";
            btnSave.Click += new EventHandler(btnSave_Click);
            btnUndo.Name = "btnUndo";
            btnUndo.Text = "Undo";
            btnUndo.Click += new EventHandler(btnUndo_Click);
            toolStrip.Items.AddRange(new ToolStripItem[] { btnSave, btnUndo });
            toolStrip.Dock = DockStyle.Top;
            propertyGrid.Dock = DockStyle.Fill;
            propertyGrid.ToolbarVisible = false;
            propertyGrid.PropertySort = PropertySort.Alphabetical;
            propertyGrid.PropertyValueChanged += new PropertyValueChangedEventHandler(propertyGrid_PropertyValueChanged);
            errorProvider.ContainerControl = this;
            Controls.Add(propertyGrid);
            Controls.Add(toolStrip);
            ClientSize = new Size(600, 500);
            FormBorderStyle = FormBorderStyle.None;
            Name = "GlobalSettingsForm";
            Load += new EventHandler(GlobalSettingsForm_Load);
            Closing += new System.ComponentModel.CancelEventHandler(GlobalSettingsForm_Closing);
            ResumeLayout(false);
            PerformLayout();
        }

        private void GlobalSettingsForm_Load(object sender, EventArgs e)
        {
            Text = Util._ControlText.GetLocalizedText("Global");
            btnSave.Text = Util._ControlText.GetLocalizedText("Save");
            btnUndo.Text = Util._ControlText.GetLocalizedText("Undo");
            Util.Localize(this);
            propertyGrid.SelectedObject = globalSettings;
            ShowBrokenRules();
        }

        private void propertyGrid_PropertyValueChanged(object s, PropertyValueChangedEventArgs e)
        {
            ShowBrokenRules();
        }

        private void ShowBrokenRules()
        {
            string rules = globalSettings == null || globalSettings.IsValid ? "" : globalSettings.BrokenRulesText;
            errorProvider.SetError(propertyGrid, rules);
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            Save();
        }

        /// <summary>Saves when there is something valid to save; returns false when the user must stay.</summary>
        private bool Save()
        {
            if (globalSettings == null || !globalSettings.IsDirty)
                return true;
            if (!globalSettings.IsValid)
            {
                // Broken rules: the user leaves the changes unsaved or stays to fix them.
                return Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes;
            }
            try
            {
                Util.GlobalSettings = (Global)globalSettings.Save();
                globalSettings = Util.GlobalSettings;
                propertyGrid.SelectedObject = globalSettings;
                ShowBrokenRules();
                return true;
            }
            catch (Exception ex)
            {
                Exception inner = ex.InnerException ?? ex;
                MessageBox.Show(inner.Message);
                return false;
            }
        }

        // Undo drops the unsaved changes by fetching the stored settings again.
        private void btnUndo_Click(object sender, EventArgs e)
        {
            Util.GlobalSettings = Global.GetItem();
            globalSettings = Util.GlobalSettings;
            propertyGrid.SelectedObject = globalSettings;
            ShowBrokenRules();
        }

        private void GlobalSettingsForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (globalSettings == null || !globalSettings.IsDirty)
                return;
            DialogResult dr = Util.PromptForSave();
            if (dr == DialogResult.Cancel)
                e.Cancel = true;
            else if (dr == DialogResult.Yes)
                e.Cancel = !Save();
        }
    }
}
