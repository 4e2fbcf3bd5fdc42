/*
 * Edits a workorder summary template as a borderless child form shown in a drop-down through an
 * IWindowsFormsEditorService. The caller sets WorkorderSummaryTemplateToEdit and _wfes, then shows
 * the form. On load, the template text is copied into a multiline editor and a combo is filled
 * with $$TOKEN$$ substitution items. The combo's left button appends the selected token to the
 * text. Save writes the text back to the property and closes the form, and the Closed handler ends
 * the drop-down so the caller can read the result.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using A;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinTabControl;
using System.Windows.Forms.Design;

namespace GarroNex
{
    public class WorkorderSummaryTemplate : Form
    {
        public IWindowsFormsEditorService _wfes;
        private UltraLabel lblSUMM;
        private UltraLabel lblTemplates;
        private UltraTextEditor txtSummary;
        private UltraComboEditor cboSubstitutions;
        private UltraButton btnSave;
        private System.ComponentModel.Container components = null;
        /// <summary>
        /// Serves as both input and output: Load reads it into the editor, and only btnSave_Click
        /// overwrites it with the edited text.
        /// </summary>
        private string _summaryTemplateToEdit;

        public WorkorderSummaryTemplate()
        {
            InitializeComponent();
            // TopLevel is false so the form can be hosted as a child control inside the drop-down
            // opened through _wfes rather than as its own window.
            TopLevel = false;
        }
        /// <summary>
        /// The designer code never creates components, so it stays null and the null check keeps
        /// this from throwing.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Forms Designer generated code
        /// <summary>
        /// btnSave is the AcceptButton, but txtSummary has AcceptsReturn and Multiline set, so
        /// pressing Enter while typing the summary adds a newline instead of saving.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.UltraWinEditors.EditorButton editorButton1 = new Infragistics.Win.UltraWinEditors.EditorButton();
            Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
            this.lblSUMM = new Infragistics.Win.Misc.UltraLabel();
            this.lblTemplates = new Infragistics.Win.Misc.UltraLabel();
            this.txtSummary = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.cboSubstitutions = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.btnSave = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.txtSummary)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboSubstitutions)).BeginInit();
            this.SuspendLayout();
            // 
            // lblSUMM
            // 
            this.lblSUMM.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lblSUMM.Location = new System.Drawing.Point(0, 55);
            this.lblSUMM.Name = "lblSUMM";
            this.lblSUMM.Size = new System.Drawing.Size(392, 19);
            this.lblSUMM.TabIndex = 127;
            this.lblSUMM.Tag = "";
            this.lblSUMM.Text = "WORKORDER_SUMMARY";
            // 
            // lblTemplates
            // 
            this.lblTemplates.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lblTemplates.Location = new System.Drawing.Point(0, 0);
            this.lblTemplates.Name = "lblTemplates";
            this.lblTemplates.Size = new System.Drawing.Size(392, 18);
            this.lblTemplates.TabIndex = 126;
            this.lblTemplates.Tag = "";
            this.lblTemplates.Text = "WORKORDER_SUMMARY_TEMPLATES";
            // 
            // txtSummary
            // 
            this.txtSummary.AcceptsReturn = true;
            this.txtSummary.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtSummary.Location = new System.Drawing.Point(0, 83);
            this.txtSummary.Multiline = true;
            this.txtSummary.Name = "txtSummary";
            this.txtSummary.Size = new System.Drawing.Size(392, 217);
            this.txtSummary.TabIndex = 124;
            // 
            // cboSubstitutions
            // 
            this.cboSubstitutions.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.cboSubstitutions.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            appearance27.Image = global::GarroNex.Properties.Resources.New16;
            editorButton1.Appearance = appearance27;
            this.cboSubstitutions.ButtonsLeft.Add(editorButton1);
            this.cboSubstitutions.Location = new System.Drawing.Point(0, 18);
            this.cboSubstitutions.Name = "cboSubstitutions";
            this.cboSubstitutions.Size = new System.Drawing.Size(392, 24);
            this.cboSubstitutions.SortStyle = Infragistics.Win.ValueListSortStyle.AscendingByValue;
            this.cboSubstitutions.TabIndex = 125;
            this.cboSubstitutions.EditorButtonClick += new Infragistics.Win.UltraWinEditors.EditorButtonEventHandler(this.lblSubstitutions_EditorButtonClick);
            // 
            // btnSave
            // 
            this.btnSave.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSave.Location = new System.Drawing.Point(459, 18);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(125, 28);
            this.btnSave.TabIndex = 128;
            this.btnSave.Tag = "";
            this.btnSave.Text = "Save";
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // WorkorderSummaryTemplate
            // 
            this.AcceptButton = this.btnSave;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(584, 333);
            this.ControlBox = false;
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.lblSUMM);
            this.Controls.Add(this.lblTemplates);
            this.Controls.Add(this.txtSummary);
            this.Controls.Add(this.cboSubstitutions);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "WorkorderSummaryTemplate";
            this.ShowInTaskbar = false;
            this.Closed += new System.EventHandler(this.WorkorderSummaryTemplate_Closed);
            this.Load += new System.EventHandler(this.WorkorderSummaryTemplate_Load);
            ((System.ComponentModel.ISupportInitialize)(this.txtSummary)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboSubstitutions)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private void lblSubstitutions_EditorButtonClick(object sender, Infragistics.Win.UltraWinEditors.EditorButtonEventArgs e)
        {
            // With no token selected the button does nothing; the chosen token is padded with
            // spaces so it stays separate from the text around it.
            if (this.cboSubstitutions.SelectedItem != null)
                this.txtSummary.AppendText(" " + this.cboSubstitutions.SelectedItem.DataValue.ToString() + " ");
        }
        private void WorkorderSummaryTemplate_Load(object sender, System.EventArgs e)
        {
            Util.Localize(this);
            // Set after Localize so the template text is placed in the editor once the controls
            // have been localized.
            this.txtSummary.Text = _summaryTemplateToEdit;
            //populate substitutions
            AddSubstitution("UNIT_SERIAL");
            AddSubstitution("UNIT_TAG");
            AddSubstitution("UNIT_CLIENT");
            AddSubstitution("UNIT_OTHER");
            // Lite builds leave out the custom, client and most account tokens.
            if (!AyaBizUtils.Lite) AddSubstitution("UNIT_CUSTOM");
            AddSubstitution("UNIT_PURCHASED");
            AddSubstitution("WORKORDER#");
            AddSubstitution("WORKORDER_CLOSEDDATE");
            AddSubstitution("WORKORDER_COMPLETEDDATE");
            AddSubstitution("WORKORDER_CREATEDDATE");
            AddSubstitution("WORKORDER_DATEOUT");
            AddSubstitution("WORKORDER_DATEPROMISED");
            AddSubstitution("WORKORDER_REQUESTEDBY");
            AddSubstitution("WORKORDER_JOBCODE");
            AddSubstitution("WORKORDER_CUSTOM");
            if (!AyaBizUtils.Lite) AddSubstitution("CLIENT_CUSTOM");
            if (!AyaBizUtils.Lite) AddSubstitution("ACCOUNT");
            if (!AyaBizUtils.Lite) AddSubstitution("ACCOUNT_ADMIN_PHONE");
            if (!AyaBizUtils.Lite) AddSubstitution("ACCOUNT_SALES_PHONE");
            AddSubstitution("ACCOUNT_SERVICE_PHONE");
            if (!AyaBizUtils.Lite) AddSubstitution("ACCOUNT_LICENSE_TYPE");
            AddSubstitution("ACCOUNT_UNLIMITED");
        }
        private void AddSubstitution(string descriptor)
        {
            // The item value is the bare token, e.g. "$$UNIT_TAG$$"; the displayed text adds the
            // localized description after it.
            ValueListItem v = this.cboSubstitutions.Items.Add("$$" + descriptor + "$$", "$$" + descriptor + "$$   " + Util._ControlText.GetLocalizedText(descriptor));
        }

        /// <summary>
        /// Set this before the form loads, and read it after the drop-down closes to get the saved
        /// text.
        /// </summary>
        public string WorkorderSummaryTemplateToEdit
        {
            get { return _summaryTemplateToEdit; }
            set { _summaryTemplateToEdit = value; }
        }
        private void btnSave_Click(object sender, EventArgs e)
        {
            // The edited text is only copied back on Save, so the template keeps its old value if
            // the drop-down is closed any other way.
            _summaryTemplateToEdit = this.txtSummary.Text;
            // Closing raises Closed, which calls CloseDropDown on _wfes.
            this.Close();
        }

        private void WorkorderSummaryTemplate_Closed(object sender, EventArgs e)
        {
            // _wfes must be set by whoever opens this form before it closes; closing the form is
            // what ends the drop-down edit.
            _wfes.CloseDropDown();
        }
    }
}
