/*
 * Edits a single Contract business object in a window. The caller hands the object in through
 * ContractToEdit, and the load handler checks the user's right level, binds the name, note, active
 * flags, region, rate sheet option and rates list to controls, then shows, hides or disables
 * controls by that right. Toolbar clicks, the close-form hotkey and the close box all lead into
 * Cleanup, which saves, deletes or prompts and decides whether the form may close. An idle-time
 * handler keeps the attached documents button image in step with the document count. ChangesMade
 * tells the caller whether anything was saved or deleted.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using CSLA;
using Infragistics;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinGrid;
namespace GarroNex
{
    /// <summary>
    /// Every handler reads the edited object from biz directly, so ContractToEdit must be set
    /// before the form is shown; the load handler reads biz.RegionID before any other setup.
    /// </summary>
    public class ContractInfoForm : System.Windows.Forms.Form
    {
        /// <summary>
        /// A second check box bound to the same Active property as chkUID1 in SetupForm; it is
        /// added to the form itself rather than to a panel.
        /// </summary>
        private System.Windows.Forms.CheckBox chkActive;
        private System.Windows.Forms.ErrorProvider errProvider;
        private System.Windows.Forms.Panel pnlSingles;
        private System.Windows.Forms.Panel panel2;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager TM;
        private System.Windows.Forms.Panel pnlCustomFields;
        private Infragistics.Win.UltraWinGrid.UltraGrid grdCustomFields;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ContractInfoForm_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ContractInfoForm_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ContractInfoForm_Toolbars_Dock_Area_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ContractInfoForm_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor baseTermsAndConditionsCustomerPriceList;
        private Infragistics.Win.Misc.UltraLabel lblName;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor baseName;
        private Infragistics.Win.Misc.UltraLabel lblNote;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor baseNote;
        private Infragistics.Win.Misc.UltraLabel lblPermanentRecord;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor basePermanentRecord;
        private Infragistics.Win.UltraWinGrid.UltraGrid grdRates;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor baseSequenceNumber;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkUID1;
        private System.Windows.Forms.HelpProvider GarroNexHelpProvider;
        private GARRATO.WinForm.Controls.GZUltraComboEditor boundRegionID;
        private Infragistics.Win.Misc.UltraLabel lblRegionID;
        private System.ComponentModel.IContainer components;
        //internal
        private bool CancelledWindow;
        /// <summary>
        /// Set by SetupCustomFieldsGrid; when true the resize handler splits the width into three
        /// panels instead of two.
        /// </summary>
        private bool ShowCustomFields;
        /// <summary>
        /// Replaced after SaveOnly by the object Save returns, and by a new item in
        /// ReloadBizObjectAfterSave; each replacement is followed by SetupForm so the controls bind
        /// to the new object.
        /// </summary>
        private Contract biz;
        /// <summary>
        /// Starting at -1 means the first idle check always sets the docs button image, even when
        /// the contract has no documents.
        /// </summary>
        private int _DocsCurrentCount = -1;
        /// <summary>
        /// Set when a save or delete succeeds and never cleared, so a later cancel does not reset
        /// it.
        /// </summary>
        private bool ChangesSaved;

        public ContractInfoForm()
        {
            InitializeComponent();
        }//eoc

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(disposing);
        }//eom

        #region Windows Form Designer generated code
        /// <summary>
        /// This method is required for Windows Forms designer support.
        /// Do not change the method contents inside the source code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar _ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("mainToolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveAndExit = new Infragistics.Win.UltraWinToolbars.ButtonTool("ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveAndExit");
            Infragistics.Win.UltraWinToolbars.ButtonTool ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowDocs = new Infragistics.Win.UltraWinToolbars.ButtonTool("ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowDocs");
            Infragistics.Win.UltraWinToolbars.ButtonTool ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowHistory = new Infragistics.Win.UltraWinToolbars.ButtonTool("ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowHistory");
            Infragistics.Win.UltraWinToolbars.ButtonTool ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveOnly = new Infragistics.Win.UltraWinToolbars.ButtonTool("ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveOnly");
            Infragistics.Win.UltraWinToolbars.ButtonTool ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Exit = new Infragistics.Win.UltraWinToolbars.ButtonTool("ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Exit");
            Infragistics.Win.UltraWinToolbars.ButtonTool ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_DeleteAndExit = new Infragistics.Win.UltraWinToolbars.ButtonTool("ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_DeleteAndExit");
            Infragistics.Win.UltraWinToolbars.ButtonTool ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_FollowUp = new Infragistics.Win.UltraWinToolbars.ButtonTool("ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_FollowUp");
            Infragistics.Win.UltraWinToolbars.ButtonTool ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Wiki = new Infragistics.Win.UltraWinToolbars.ButtonTool("ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Wiki");
            Infragistics.Win.UltraWinToolbars.ButtonTool ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveAndExit1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveAndExit");
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowDocs1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowDocs");
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowHistory1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowHistory");
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveOnly1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveOnly");
            Infragistics.Win.UltraWinToolbars.ButtonTool ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Exit1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Exit");
            Infragistics.Win.UltraWinToolbars.ButtonTool ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_DeleteAndExit1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_DeleteAndExit");
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_FollowUp1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_FollowUp");
            Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Wiki1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Wiki");
            Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
            this.chkActive = new System.Windows.Forms.CheckBox();
            this.pnlSingles = new System.Windows.Forms.Panel();
            this.boundRegionID = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.lblRegionID = new Infragistics.Win.Misc.UltraLabel();
            this.lblName = new Infragistics.Win.Misc.UltraLabel();
            this.baseName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblNote = new Infragistics.Win.Misc.UltraLabel();
            this.baseNote = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblPermanentRecord = new Infragistics.Win.Misc.UltraLabel();
            this.chkUID1 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.baseSequenceNumber = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.errProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.panel2 = new System.Windows.Forms.Panel();
            this.grdRates = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.baseTermsAndConditionsCustomerPriceList = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.pnlCustomFields = new System.Windows.Forms.Panel();
            this.grdCustomFields = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this._ContractInfoForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.TM = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._ContractInfoForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ContractInfoForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ContractInfoForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.GarroNexHelpProvider = new System.Windows.Forms.HelpProvider();
            this.pnlSingles.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.boundRegionID)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.baseName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.baseNote)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkUID1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.baseSequenceNumber)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errProvider)).BeginInit();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdRates)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.baseTermsAndConditionsCustomerPriceList)).BeginInit();
            this.pnlCustomFields.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdCustomFields)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TM)).BeginInit();
            this.SuspendLayout();
            // 
            // chkActive
            // 
            this.chkActive.Location = new System.Drawing.Point(-336, 28);
            this.chkActive.Name = "chkActive";
            this.chkActive.Size = new System.Drawing.Size(185, 27);
            this.chkActive.TabIndex = 5;
            // 
            // pnlSingles
            // 
            this.pnlSingles.Controls.Add(this.boundRegionID);
            this.pnlSingles.Controls.Add(this.lblRegionID);
            this.pnlSingles.Controls.Add(this.lblName);
            this.pnlSingles.Controls.Add(this.baseName);
            this.pnlSingles.Controls.Add(this.lblNote);
            this.pnlSingles.Controls.Add(this.baseNote);
            this.pnlSingles.Controls.Add(this.lblPermanentRecord);
            this.pnlSingles.Controls.Add(this.chkUID1);
            this.pnlSingles.Controls.Add(this.baseSequenceNumber);
            this.pnlSingles.Dock = System.Windows.Forms.DockStyle.Left;
            this.pnlSingles.Location = new System.Drawing.Point(0, 43);
            this.pnlSingles.Name = "pnlSingles";
            this.pnlSingles.Size = new System.Drawing.Size(300, 483);
            this.pnlSingles.TabIndex = 96;
            // 
            // boundRegionID
            // 
            this.boundRegionID.AllowEmptySelection = false;
            this.boundRegionID.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.boundRegionID.Location = new System.Drawing.Point(10, 104);
            this.boundRegionID.Name = "boundRegionID";
            this.boundRegionID.Size = new System.Drawing.Size(259, 24);
            this.boundRegionID.TabIndex = 139;
            this.boundRegionID.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.boundRegionID_NeedMoreData);
            // 
            // lblRegionID
            // 
            this.lblRegionID.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblRegionID.Location = new System.Drawing.Point(10, 87);
            this.lblRegionID.Name = "lblRegionID";
            this.lblRegionID.Size = new System.Drawing.Size(259, 18);
            this.lblRegionID.TabIndex = 140;
            this.lblRegionID.Tag = "";
            this.lblRegionID.Text = "RegionID";
            this.lblRegionID.WrapText = false;
            // 
            // lblName
            // 
            this.lblName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblName.Location = new System.Drawing.Point(10, 135);
            this.lblName.Name = "lblName";
            this.lblName.Size = new System.Drawing.Size(259, 18);
            this.lblName.TabIndex = 136;
            this.lblName.Tag = "";
            this.lblName.Text = "Name";
            // 
            // baseName
            // 
            this.baseName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.baseName.Location = new System.Drawing.Point(10, 55);
            this.baseName.Name = "baseName";
            this.baseName.Size = new System.Drawing.Size(259, 24);
            this.baseName.TabIndex = 1;
            // 
            // lblNote
            // 
            this.lblNote.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblNote.Location = new System.Drawing.Point(10, 37);
            this.lblNote.Name = "lblNote";
            this.lblNote.Size = new System.Drawing.Size(259, 18);
            this.lblNote.TabIndex = 134;
            this.lblNote.Tag = "";
            this.lblNote.Text = "Note";
            // 
            // baseNote
            // 
            this.baseNote.AcceptsReturn = true;
            this.baseNote.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.baseNote.Location = new System.Drawing.Point(10, 209);
            this.baseNote.Multiline = true;
            this.baseNote.Name = "baseNote";
            this.baseNote.Size = new System.Drawing.Size(283, 204);
            this.baseNote.TabIndex = 3;
            // 
            // lblPermanentRecord
            // 
            this.lblPermanentRecord.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblPermanentRecord.Location = new System.Drawing.Point(10, 190);
            this.lblPermanentRecord.Name = "lblPermanentRecord";
            this.lblPermanentRecord.Size = new System.Drawing.Size(259, 19);
            this.lblPermanentRecord.TabIndex = 138;
            this.lblPermanentRecord.Tag = "";
            this.lblPermanentRecord.Text = "Options";
            // 
            // chkUID1
            // 
            this.chkUID1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkUID1.Checked = true;
            this.chkUID1.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkUID1.Location = new System.Drawing.Point(10, 9);
            this.chkUID1.Name = "chkUID1";
            this.chkUID1.Size = new System.Drawing.Size(259, 19);
            this.chkUID1.TabIndex = 0;
            this.chkUID1.Tag = "";
            this.chkUID1.Text = "Active";
            // 
            // baseSequenceNumber
            // 
            this.baseSequenceNumber.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.baseSequenceNumber.FormatString = "0";
            this.baseSequenceNumber.Location = new System.Drawing.Point(10, 153);
            this.baseSequenceNumber.MaskInput = "nnnnnnnnnnnnnnn";
            this.baseSequenceNumber.Name = "baseSequenceNumber";
            this.baseSequenceNumber.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Integer;
            this.baseSequenceNumber.Size = new System.Drawing.Size(259, 24);
            this.baseSequenceNumber.TabIndex = 2;
            // 
            // errProvider
            // 
            this.errProvider.ContainerControl = this;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.grdRates);
            this.panel2.Controls.Add(this.baseTermsAndConditionsCustomerPriceList);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel2.Location = new System.Drawing.Point(300, 43);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(300, 483);
            this.panel2.TabIndex = 101;
            // 
            // grdRates
            // 
            this.grdRates.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.grdRates.Cursor = System.Windows.Forms.Cursors.Hand;
            this.grdRates.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.TemplateOnBottom;
            this.grdRates.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True;
            this.grdRates.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True;
            this.grdRates.Location = new System.Drawing.Point(16, 37);
            this.grdRates.Name = "grdRates";
            this.grdRates.Size = new System.Drawing.Size(268, 384);
            this.grdRates.TabIndex = 1;
            this.grdRates.Tag = "";
            this.grdRates.Text = "Rates";
            this.grdRates.BeforeRowInsert += new Infragistics.Win.UltraWinGrid.BeforeRowInsertEventHandler(this.grdRates_BeforeRowInsert);
            // 
            // baseTermsAndConditionsCustomerPriceList
            // 
            this.baseTermsAndConditionsCustomerPriceList.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.baseTermsAndConditionsCustomerPriceList.Checked = true;
            this.baseTermsAndConditionsCustomerPriceList.CheckState = System.Windows.Forms.CheckState.Checked;
            this.baseTermsAndConditionsCustomerPriceList.Location = new System.Drawing.Point(20, 9);
            this.baseTermsAndConditionsCustomerPriceList.Name = "baseTermsAndConditionsCustomerPriceList";
            this.baseTermsAndConditionsCustomerPriceList.Size = new System.Drawing.Size(260, 19);
            this.baseTermsAndConditionsCustomerPriceList.TabIndex = 0;
            this.baseTermsAndConditionsCustomerPriceList.Tag = "";
            this.baseTermsAndConditionsCustomerPriceList.Text = "Use as customer rate sheet (Replaces GarroNex rate sheet)";
            // 
            // pnlCustomFields
            // 
            this.pnlCustomFields.Controls.Add(this.grdCustomFields);
            this.pnlCustomFields.Dock = System.Windows.Forms.DockStyle.Right;
            this.pnlCustomFields.Location = new System.Drawing.Point(459, 43);
            this.pnlCustomFields.Name = "pnlCustomFields";
            this.pnlCustomFields.Size = new System.Drawing.Size(269, 483);
            this.pnlCustomFields.TabIndex = 108;
            // 
            // grdCustomFields
            // 
            this.grdCustomFields.Cursor = System.Windows.Forms.Cursors.Hand;
            this.grdCustomFields.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grdCustomFields.Location = new System.Drawing.Point(0, 0);
            this.grdCustomFields.Name = "grdCustomFields";
            this.grdCustomFields.Size = new System.Drawing.Size(269, 483);
            this.grdCustomFields.TabIndex = 0;
            this.grdCustomFields.Tag = "";
            this.grdCustomFields.Text = "Custom Fields";
            this.grdCustomFields.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.grdCustomFields_AfterCellUpdate);
            // 
            // _ContractInfoForm_Toolbars_Dock_Area_Left
            // 
            this._ContractInfoForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ContractInfoForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._ContractInfoForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._ContractInfoForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ContractInfoForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 43);
            this._ContractInfoForm_Toolbars_Dock_Area_Left.Name = "_ContractInfoForm_Toolbars_Dock_Area_Left";
            this._ContractInfoForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 483);
            this._ContractInfoForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.TM;
            // 
            // TM
            // 
            this.TM.DesignerFlags = 1;
            this.TM.DockWithinContainer = this;
            this.TM.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.TM.ShowFullMenusDelay = 500;
            _ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar.DockedColumn = 0;
            _ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar.DockedRow = 0;
            _ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveAndExit,
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowDocs,
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Wiki,
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowHistory,
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_FollowUp,
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveOnly,
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_DeleteAndExit,
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Exit});
            _ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar.Text = "mainToolbar";
            this.TM.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            _ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar});
            this.TM.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.TM.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.TM.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveAndExit1.SharedPropsInternal.AccessibleDescription = "Save & exit";
            appearance15.Image = global::GarroNex.Properties.Resources.SaveExit32;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveAndExit1.SharedPropsInternal.AppearancesLarge.Appearance = appearance15;
            appearance16.Image = global::GarroNex.Properties.Resources.SaveExit16;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveAndExit1.SharedPropsInternal.AppearancesSmall.Appearance = appearance16;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveAndExit1.SharedPropsInternal.Caption = "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveAndExit";
            appearance17.Image = global::GarroNex.Properties.Resources.Documents32;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowDocs1.SharedPropsInternal.AppearancesLarge.Appearance = appearance17;
            appearance18.Image = global::GarroNex.Properties.Resources.Documents16;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowDocs1.SharedPropsInternal.AppearancesSmall.Appearance = appearance18;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowDocs1.SharedPropsInternal.Caption = "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowDocs";
            appearance19.Image = global::GarroNex.Properties.Resources.RecordHistory32;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowHistory1.SharedPropsInternal.AppearancesLarge.Appearance = appearance19;
            appearance20.Image = global::GarroNex.Properties.Resources.RecordHistory16;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowHistory1.SharedPropsInternal.AppearancesSmall.Appearance = appearance20;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowHistory1.SharedPropsInternal.Caption = "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowHistory";
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveOnly1.SharedPropsInternal.Caption = "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveOnly";
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveOnly1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Exit1.SharedPropsInternal.Caption = "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Exit";
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Exit1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance21.Image = global::GarroNex.Properties.Resources.Delete32;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_DeleteAndExit1.SharedPropsInternal.AppearancesLarge.Appearance = appearance21;
            appearance22.Image = global::GarroNex.Properties.Resources.Delete16;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_DeleteAndExit1.SharedPropsInternal.AppearancesSmall.Appearance = appearance22;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_DeleteAndExit1.SharedPropsInternal.Caption = "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_DeleteAndExit";
            appearance23.Image = global::GarroNex.Properties.Resources.FollowUp32;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_FollowUp1.SharedPropsInternal.AppearancesLarge.Appearance = appearance23;
            appearance24.Image = global::GarroNex.Properties.Resources.FollowUp16;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_FollowUp1.SharedPropsInternal.AppearancesSmall.Appearance = appearance24;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_FollowUp1.SharedPropsInternal.Caption = "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_FollowUp";
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_FollowUp1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance25.Image = global::GarroNex.Properties.Resources.Wiki32;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Wiki1.SharedPropsInternal.AppearancesLarge.Appearance = appearance25;
            appearance26.Image = global::GarroNex.Properties.Resources.Wiki16;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Wiki1.SharedPropsInternal.AppearancesSmall.Appearance = appearance26;
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Wiki1.SharedPropsInternal.Caption = "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Wiki";
            this.TM.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveAndExit1,
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowDocs1,
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowHistory1,
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveOnly1,
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Exit1,
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_DeleteAndExit1,
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_FollowUp1,
            ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Wiki1});
            this.TM.UseLargeImagesOnToolbar = true;
            this.TM.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.TM_ToolClick);
            // 
            // _ContractInfoForm_Toolbars_Dock_Area_Right
            // 
            this._ContractInfoForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ContractInfoForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._ContractInfoForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._ContractInfoForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ContractInfoForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(728, 43);
            this._ContractInfoForm_Toolbars_Dock_Area_Right.Name = "_ContractInfoForm_Toolbars_Dock_Area_Right";
            this._ContractInfoForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 483);
            this._ContractInfoForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.TM;
            // 
            // _ContractInfoForm_Toolbars_Dock_Area_Top
            // 
            this._ContractInfoForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ContractInfoForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._ContractInfoForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._ContractInfoForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ContractInfoForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._ContractInfoForm_Toolbars_Dock_Area_Top.Name = "_ContractInfoForm_Toolbars_Dock_Area_Top";
            this._ContractInfoForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(728, 43);
            this._ContractInfoForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.TM;
            // 
            // _ContractInfoForm_Toolbars_Dock_Area_Bottom
            // 
            this._ContractInfoForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ContractInfoForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._ContractInfoForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._ContractInfoForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ContractInfoForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 526);
            this._ContractInfoForm_Toolbars_Dock_Area_Bottom.Name = "_ContractInfoForm_Toolbars_Dock_Area_Bottom";
            this._ContractInfoForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(728, 0);
            this._ContractInfoForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.TM;
            // 
            // ContractInfoForm
            // 
            this.AllowDrop = true;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(728, 526);
            this.Controls.Add(this.pnlCustomFields);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.pnlSingles);
            this.Controls.Add(this.chkActive);
            this.Controls.Add(this._ContractInfoForm_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._ContractInfoForm_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._ContractInfoForm_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._ContractInfoForm_Toolbars_Dock_Area_Top);
            this.GarroNexHelpProvider.SetHelpKeyword(this, "");
            this.GarroNexHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.MinimumSize = new System.Drawing.Size(614, 563);
            this.Name = "ContractInfoForm";
            this.GarroNexHelpProvider.SetShowHelp(this, true);
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.ContractInfoForm_Closing);
            this.Load += new System.EventHandler(this.ContractInfoForm_Load);
            this.SizeChanged += new System.EventHandler(this.ContractInfoForm_SizeChanged);
            this.DragDrop += new System.Windows.Forms.DragEventHandler(this.ContractInfoForm_DragDrop);
            this.DragEnter += new System.Windows.Forms.DragEventHandler(this.ContractInfoForm_DragEnter);
            this.pnlSingles.ResumeLayout(false);
            this.pnlSingles.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.boundRegionID)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.baseName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.baseNote)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkUID1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.baseSequenceNumber)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errProvider)).EndInit();
            this.panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grdRates)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.baseTermsAndConditionsCustomerPriceList)).EndInit();
            this.pnlCustomFields.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grdCustomFields)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TM)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion

        //------------------------------------------------------------------
        #region FormEvents

        //-----------------------------------
        //form load
        private void ContractInfoForm_Load(object sender, System.EventArgs e)
        {

            // The help path is the base help URL with this object's page appended.
            GarroNexHelpProvider.HelpNamespace = Util.BaseHelpUrl + @"bizobj_contract.htm";
            Cursor.Current = Cursors.WaitCursor;

            // Kept hidden while binding, localization and layout run, and shown again at the end
            // of this handler.
            Visible = false;

            Icon = global::GarroNex.Properties.Resources.Contract;

            //Right Check
            if (AyaBizUtils.Right("Object.Contract") <= 1)
            {
                // A right level of 1 or less ends the load here: the user gets a message and the
                // form closes, so none of the setup below runs.
                System.Windows.Forms.DialogResult result = MessageBox.Show(String.Format(Util._ControlText.GetLocalizedText("sys err - insufficient rights"), Util._ControlText.GetLocalizedText("Rates")));
                this.Close();
                return;
            }

            // Reads biz.RegionID, so biz must already be assigned. SetupForm then binds the rates
            // list before SetupRatesGrid runs, because that method looks up grid columns that only
            // exist once the list is bound.
            FillRegionComboSelected();

            //Seed form functions with initial field values etc
            SetupForm();

            //configure grids
            SetupRatesGrid();

            Util.LocalizeHelperInsertMenu(TM, this);


            //Localize form caption and controls
            Util.Localize(this);

            //Load Toolbars/menus customization if exists
            Util.LoadFormCustomization("ContractInfo", this, TM, false);

            //Add plugin menu hook
            Util.PluginInsertMenu(TM, new Util.PluginMenuOptionData(true, RootObjectTypes.Contract, biz, null));

            Cursor.Current = Cursors.Default;

            Util.EnsureFormVisible(this);

            // Runs after the saved toolbar customization is loaded, so the rights-based visibility
            // and enabled states are applied last.
            ResetControlsLayoutAndColor();

            Application.Idle += new EventHandler(PeriodicCheck);
            Visible = true;
        }

        //-----------------------------------
        //form closing
        private void ContractInfoForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {

            // Cleanup sets CancelledWindow just before it calls Close itself, so this prompt is
            // skipped for closes that Cleanup has already handled. Otherwise a false result from
            // the PromptToSave check cancels the close, and the idle handler stays attached while
            // the form remains open.
            if (!CancelledWindow)
                if (!Cleanup(RecordActionType.PromptToSave))
                {
                    e.Cancel = true;
                    return;
                }

            //Remove timer event or form stays in memory
            Application.Idle -= new EventHandler(PeriodicCheck); //must do befor form close event

            //Save & cleanup toolbar customizations
            Util.SaveFormCustomization("ContractInfo", this, TM, false);
        }

        //-----------------------------------
        //form resize
        private void ContractInfoForm_SizeChanged(object sender, System.EventArgs e)
        {
            // Splits the client width evenly between the visible panels. For a 728-pixel display
            // width that gives 242 each when custom fields are shown, or 364 for two panels. The
            // rate description column gets the panel width less 48, which is 194 or 316.
            int newWid = 0;
            if (ShowCustomFields)
            {
                System.Drawing.Rectangle x = this.DisplayRectangle;
                newWid = (this.DisplayRectangle.Width) / 3;
            }
            else
            {
                newWid = (this.DisplayRectangle.Width) / 2;
            }
            pnlSingles.Width = newWid;
            panel2.Width = newWid;
            if (ShowCustomFields)
                pnlCustomFields.Width = newWid;
            // The check keeps this handler from failing when the rates grid has no such column, as
            // is the case before the Rates list is bound.
            if (this.grdRates.DisplayLayout.Bands[0].Columns.Exists("RateDescription"))
            {
                this.grdRates.DisplayLayout.Bands[0].Columns["RateDescription"].Width = newWid - 48;
            }
        }
        //--------------------------------
        //TOOLBAR PROCESSING
        //--------------------------------
        private void TM_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            DocsForm frmDocs;

            RecordHistoryForm formH;
            FollowUpSelector frmFollowUp;

            // The keys are the tool names given in InitializeComponent, so renaming a tool there
            // means changing the matching case here.
            switch (e.Tool.Key)
            {
                case "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveAndExit":
                    Cleanup(RecordActionType.SaveAndExit);
                    break;

                case "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowDocs":
                    //Show the attached docs form
                    frmDocs = new DocsForm();
                    // The docs form receives the contract's own Docs collection. Any change in the
                    // count is picked up by the idle check, which updates this button's image.
                    frmDocs.DocsToEdit = biz.Docs;
                    frmDocs.RootObjectID = biz.ID;
                    frmDocs.ExactObjectType = frmDocs.RootObjectType = RootObjectTypes.Contract;
                    frmDocs.ShowDialog();
                    break;

                case "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowHistory":

                    // The history dialog is built from the creator, modifier and timestamps on
                    // biz, and it is disposed after it closes.
                    formH = new RecordHistoryForm(biz.Creator, biz.Modifier, biz.Created, biz.Modified);
                    formH.ShowDialog();
                    formH.Dispose();
                    break;

                case "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveOnly":
                    Cleanup(RecordActionType.SaveOnly);
                    break;

                case "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Exit":
                    // Goes through the Closing handler, which prompts to save when the contract
                    // has unsaved changes.
                    this.Close();
                    break;

                case "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_DeleteAndExit":
                    Cleanup(RecordActionType.DeleteAndExit);
                    break;


                case "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_FollowUp":
                    frmFollowUp = new FollowUpSelector(biz.ID, RootObjectTypes.Contract);
                    frmFollowUp.ShowDialog();
                    frmFollowUp.Dispose();
                    break;

                case "ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Wiki":

                    Util.OpenWikiPage(RootObjectTypes.Contract, biz.ID, false);

                    break;

            }
        }

        #endregion
        //------------------------------------------------------------------

        #region Methods


        //------------------------------------------------------------------
        //PeriodicCheck - perform events that cannot be preempted otherwise
        private void PeriodicCheck(object sender, System.EventArgs e)
        {
            RefreshDocsButtonImage();
        }

        //Update the attached docs button image when the number of docs changes
        private void RefreshDocsButtonImage()
        {
            // Runs on every application idle, so the count comparison returns early. The image is
            // reset only when the count changes, for example from 0 to 1.
            if (_DocsCurrentCount == biz.Docs.Count)
                return;
            _DocsCurrentCount = biz.Docs.Count;
            Util.AssignedDocsSetImage(TM, (_DocsCurrentCount > 0));
        }

        //------------------------------------------------------------
        #region Right control

        void FillRegionCombo()
        {
            // Same fill as FillRegionComboSelected and the NeedMoreData handler, except for the
            // third argument and the ID passed.
            Util.FillGZComboBoxWithNameIDList("ContractRegion",
                this.boundRegionID, false, Guid.Empty, true);
        }

        void FillRegionComboSelected()
        {
            Util.FillGZComboBoxWithNameIDList("ContractRegion",
               this.boundRegionID, true, biz.RegionID, true);
        }
        #endregion
        #endregion
        //----------------------------------------------------------------

        #region Public routines

        //-----------------------------------
        //ContractToEdit
        //public get/set Contract object for maintenance
        public Contract ContractToEdit
        {
            // The setter only stores the reference and does no rebinding, so it must be assigned
            // before the form loads.
            get { return biz; }
            set { biz = value; }
        }
        //-----------------------------------

        //-----------------------------------
        //ChangesMade
        //public get indicating if changes were saved
        //if needed
        public bool ChangesMade
        {
            // True once any save or delete made through this form has succeeded.
            get { return ChangesSaved; }
        }
        //-----------------------------------

        //--------------------------------------------------------------
        //Cleanup
        //returns False if form should remain open
        private bool Cleanup(RecordActionType userAction)
        {
            //force validation
            lblPermanentRecord.Focus();

            // save request
            switch (userAction)
            {
                // A branch returns false only where the form must stay open: a failed or
                // unconfirmed delete, a broken-rules prompt answered no, a cancelled save prompt,
                // or an action with no case here. Focus was moved to a label first so that an edit
                // still in the focused control is validated and written to biz before IsDirty or
                // IsSavable is read.
                case RecordActionType.DeleteAndExit:
                    System.Windows.Forms.DialogResult dr = Util.PromptForDelete();
                    if (dr == DialogResult.Yes) //delete
                    {
                        try
                        {
                            // Deletes by ID, so edits made in this window are not saved first. Any
                            // failure is reported and the form stays open.
                            Contract.DeleteItem(biz.ID);
                        }
                        catch (Exception ex)
                        {
                            Util.ReportSQLError(ex);
                            return false;
                        }

                        // Set before Close so the Closing handler does not run Cleanup again and
                        // prompt to save a record that was just deleted.
                        CancelledWindow = true;
                        this.Close();
                        ChangesSaved = true;//flag changes
                        return true;
                    }
                    return false;


                case RecordActionType.SaveAndExit:
                    // Saves only when IsSavable. Otherwise a dirty object gets the broken-rules
                    // prompt, where Yes closes without saving, and a clean object simply closes.
                    if (biz.IsSavable)
                    {
                        biz.ApplyEdit();
                        biz.Save();
                        this.CancelledWindow = true;
                        ChangesSaved = true;//flag changes
                        this.Close();
                        return true;
                    }
                    else
                    {
                        if (biz.IsDirty)
                        {
                            System.Windows.Forms.DialogResult dialogResult = Util.PromptForBrokenRulesCancelSave();

                            if (dialogResult == DialogResult.Yes)
                            {
                                CancelledWindow = true;
                                this.Close();
                                return true;
                            }
                            return false;
                        }
                        CancelledWindow = true;
                        this.Close();
                        return true;
                    }

                case RecordActionType.SaveAndNew:
                    if (biz.IsSavable)
                    {
                        biz.ApplyEdit();
                        biz.Save();
                        // Starts a fresh contract in the same window instead of closing; no
                        // outcome of this case closes the form.
                        ReloadBizObjectAfterSave();
                        ChangesSaved = true;//flag changes
                        return true;
                    }
                    else
                    {
                        if (biz.IsDirty)
                        {
                            System.Windows.Forms.DialogResult dialogResult = Util.PromptForBrokenRulesCancelSave();

                            if (dialogResult == DialogResult.Yes)
                            {
                                ReloadBizObjectAfterSave();
                                return true;
                            }
                            return false;
                        }
                        ReloadBizObjectAfterSave();
                        return true;
                    }

                case RecordActionType.SaveOnly:
                    if (biz.IsSavable)
                    {
                        biz.ApplyEdit();
                        // Unlike the other save paths, this keeps the object returned by Save and
                        // rebinds every control to it with SetupForm, because the window stays
                        // open on that object.
                        biz = (Contract)biz.Save();
                        SetupForm();
                        ChangesSaved = true;//flag changes
                        return true;
                    }
                    // When the object cannot be saved, nothing is saved and no prompt is shown.
                    return true;

                case RecordActionType.PromptToSave:
                    // A clean object closes without a prompt. Cancel keeps the form open, No
                    // closes without saving by falling through to the final return true, and Yes
                    // saves when it can.
                    if (biz.IsDirty)
                    {
                        System.Windows.Forms.DialogResult dialogResult = Util.PromptForSave();
                        if (dialogResult == DialogResult.Cancel)
                            return false;
                        if (dialogResult == DialogResult.Yes)
                        {
                            if (biz.IsSavable)
                            {
                                biz.ApplyEdit();
                                biz.Save();
                                ChangesSaved = true;//flag changes
                                return true;
                            }
                            else
                            {
                                // Reached only after IsDirty was true above. Yes on the
                                // broken-rules prompt lets the close go ahead without saving.
                                if (biz.IsDirty)
                                {
                                    System.Windows.Forms.DialogResult findokcancel = Util.PromptForBrokenRulesCancelSave();
                                    if (findokcancel == DialogResult.Yes)
                                    {
                                        return true;
                                    }
                                    else
                                        return false;
                                }
                                else
                                {
                                    return true;
                                }
                            }
                        }
                    }
                    return true;
            }
            // Reached only for an action value with no case above, which keeps the form open.
            return false;
        }//eoc

        private void ReloadBizObjectAfterSave()
        {
            try
            {
                // A new contract replaces biz and SetupForm rebinds the controls. A failure in
                // either call is shown in a message box with the exception's message and source.
                biz = Contract.NewItem();
                SetupForm();
            }
            catch (Exception ex)
            {

                System.Windows.Forms.DialogResult result = System.Windows.Forms.MessageBox.Show(ex.Message + Environment.NewLine + ex.Source);
            }

        }
        #endregion
        //------------------------------------------------------------------
        #region Grids

        #region Rates
        private void grdRates_BeforeRowInsert(object sender, Infragistics.Win.UltraWinGrid.BeforeRowInsertEventArgs e)
        {
            //Add to colcontrol
            biz.Rates.Add(biz);

            // Cancelling the grid's own template insert leaves the item added to biz.Rates above
            // as the only new row. That row reaches the grid through the DataSource binding to
            // Rates.
            e.Cancel = true; //This is what triggers inserting into grid at the right time
        }
        /// <summary>
        /// Needs the Rates binding from SetupForm already in place, because the columns looked up
        /// by name here come from that bound list.
        /// </summary>
        private void SetupRatesGrid()
        {
            //-------------------------
            //configure the grid
            Util.GridPreLocalize("biz_Rates", this.grdRates.DisplayLayout.Bands[0]);
            Util.GridHideEditableBizObjectInternalFields(grdRates);

            // Hidden in addition to the internal fields that the helper above hides.
            this.grdRates.DisplayLayout.Bands[0].Columns["ServiceBankUsePercent"].Hidden = true;
            SetupRatePricingColumnValueList();
            Util.LocalizeGrid(grdRates);

            Util.SetTextColumnsNullable(grdRates);

        }

        private void SetupRatePricingColumnValueList()
        {
            //-----------------------------
            //Configure rates drop down
            //-----------------------------
            RatePickList l = RatePickList.GetListAllActiveRates();
            // Rebuilds the rate dropdown on each call: the old list is detached first and a new
            // one is built from every active rate.
            grdRates.DisplayLayout.Bands[0].Columns["RateDescription"].ValueList = null;

            // The first item maps Guid.Empty to the no-selection text, so a rate row can be left
            // unset.
            Infragistics.Win.ValueList vl = new Infragistics.Win.ValueList();

            //Add a "None" choice first
            Infragistics.Win.ValueListItem vlhNone = vl.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);

            foreach (RatePickList.RatePickListInfo r in l)
            {
                //Only selectable contract rates
                if (!r.Selectable) continue;
                // Only rates that are both selectable and marked as contract rates are offered.
                // For example, an active rate with IsContract false is skipped.
                if (!r.IsContract) continue;
                Infragistics.Win.ValueListItem vli = vl.ValueListItems.Add(r.ID, r.Name);
            }
            vl.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
            grdRates.DisplayLayout.Bands[0].Columns["RateDescription"].ValueList = vl;
            // Makes the description column a validating dropdown over this list, with typed text
            // auto-completed against the item names.
            grdRates.DisplayLayout.Bands[0].Columns["RateDescription"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            grdRates.DisplayLayout.Bands[0].Columns["RateDescription"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

        }

        #endregion
        //------------------------------------------------------------------

        #region CustomFields
        //------------------------------------------------------------------
        private void SetupCustomFieldsGrid()
        {
            // The helper both configures the grid for "CusCon" and returns whether there are
            // custom fields to show. The flag also drives the three-way width split in the resize
            // handler.
            ShowCustomFields = Util.PrepareCustomFieldsGrid("CusCon", grdCustomFields);
            if (ShowCustomFields)
            {
                pnlCustomFields.Visible = true;
                Util.GridFromCustomFields(biz, grdCustomFields);
            }

            else
                pnlCustomFields.Visible = false;
        }

        private void grdCustomFields_AfterCellUpdate(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
            // Copies the whole grid back into biz after every cell edit, so the object is current
            // before any save.
            Util.GridToCustomFields(biz, grdCustomFields);
        }
        #endregion
        //------------------------------------------------------------------
        #endregion
        //------------------------------------------------------------------

        #region Drag/drop
        void ContractInfoForm_DragEnter(System.Object sender, System.Windows.Forms.DragEventArgs e)
        {
            Util.DragEnter(e);
        }

        void ContractInfoForm_DragDrop(System.Object sender, System.Windows.Forms.DragEventArgs e)
        {
            // Dropped items are passed to the shared helper along with this contract's Docs
            // collection and ID. The idle check then updates the docs button if the count changed.
            Util.DragDrop(e, biz.Docs, RootObjectTypes.Contract, biz.ID, RootObjectTypes.Contract);
        }
        #endregion
        //------------------------------------------------------------------
        #region DataBinding

        private void SetupForm()
        {
            //Custom fields
            SetupCustomFieldsGrid();
            //Set up broken rules display
            biz.GetBrokenRulesCollection().ListChanged += new System.ComponentModel.ListChangedEventHandler(BrokenRulesList_ListChanged);

            //Write each data field shown on the form here

            //name
            Util.BindField(this.baseName, "Text", biz, "Name");
            //Note
            Util.BindField(this.baseNote, "Text", biz, "Notes");
            //Active
            Util.BindField(this.chkUID1, "Checked", biz, "Active");
            //rate sheet terms
            Util.BindField(this.baseTermsAndConditionsCustomerPriceList, "Checked", biz, "ContractRatesOnly");
            //region
            Util.BindField(this.boundRegionID, "Value", biz, "RegionID");
            //rates grid
            Util.BindField(this.grdRates, "DataSource", biz, "Rates");
            //Title
            this.Text = biz.Name;
            //Active
            Util.BindField(chkActive, "Checked", biz, "Active");

            //Feedback
            BrokenRulesList_ListChanged(null, null);
        }

        //catch the broken rules collection changed
        //provides visual feedback on errors in an error provider
        private void BrokenRulesList_ListChanged(object sender, System.ComponentModel.ListChangedEventArgs e)
        {
            // Called with null arguments at the end of SetupForm to show the initial state, and by
            // the broken-rules list on each change; the arguments are not used. SetupForm
            // subscribes this handler on the broken-rules collection of whichever object biz holds
            // at that moment, so each rebind after a save adds a subscription on the new object.
            Util.BrokenRuleFeedback(this, biz, errProvider);
        }
        #endregion
        //------------------------------------------------------------------

        /// <summary>
        /// Precessing for RegionID GZUltraComboEditor
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void boundRegionID_NeedMoreData()
        {
            // Refills the region combo on request, passing the current RegionID with false as the
            // third argument, unlike the load-time fill, which passes true.
            Util.FillGZComboBoxWithNameIDList("ContractRegion",
               this.boundRegionID, false, biz.RegionID, true);
        }
        #region "Local Functions"

        //----------------------------------
        //ResetControlsLayoutAndColor
        //Resets the read/only modes, cell colors
        //and visibility according to security and
        //business rules so when records change
        //everything displayed is appropriate
        private void ResetControlsLayoutAndColor()
        {
            //Toolbar Buttons
            TM.Tools["ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_DeleteAndExit"].SharedProps.Visible = (AyaBizUtils.Right("Object.Contract") == 4);

            // How the right levels are read here: 1 or less never gets this far because the load
            // handler closes the form, 2 makes the fields and grids read-only, 3 can edit and
            // save, and 4 also sees the delete tool.
            bool cpr = (AyaBizUtils.Right("Object.Contract") < 3);

            TM.Tools["ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveAndExit"].SharedProps.Visible = (!cpr);
            TM.Tools["ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_SaveOnly"].SharedProps.Visible = (!cpr);
            // The Exit tool is hidden for every user. The window is closed through the close box
            // or the close hotkey, and both reach the Closing handler.
            TM.Tools["ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Exit"].SharedProps.Visible = false;
            // Follow-up is gated by a separate right on schedule markers, which must be greater
            // than 1.
            TM.Tools["ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_FollowUp"].SharedProps.Visible = AyaBizUtils.Right("Object.ScheduleMarker") > 1;
            TM.Tools["ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_Wiki"].SharedProps.Visible = biz.CanWiki;
            TM.Tools["ContractInfoForm_Toolbars_Dock_Area_Left_Toolbar_Tools_ShowDocs"].SharedProps.Visible = !AyaBizUtils.Lite;

            //Fields
            this.baseName.Enabled = !cpr;
            this.baseSequenceNumber.Enabled = !cpr;

            this.baseNote.Enabled = !cpr;

            this.baseTermsAndConditionsCustomerPriceList.Enabled = !cpr;
            this.chkUID1.Enabled = !cpr;

            //Handle changes to edit or read only
            if (cpr)
            {
                // Read-only users get no add-row template, no delete and no edit in either grid.
                this.grdRates.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
                this.grdRates.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
                this.grdRates.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False;

                this.grdCustomFields.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
                this.grdCustomFields.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
                this.grdCustomFields.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False;

            }
            else
            {
                // Restores the rates grid permissions that InitializeComponent sets, and applies
                // the same permissions to custom fields.
                this.grdRates.DisplayLayout.Override.AllowAddNew = AllowAddNew.TemplateOnBottom;
                this.grdRates.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True;
                this.grdRates.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True;

                this.grdCustomFields.DisplayLayout.Override.AllowAddNew = AllowAddNew.TemplateOnBottom;
                this.grdCustomFields.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True;
                this.grdCustomFields.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True;


            }
        }
        //----------------------------------
        #endregion
        #region Keyboard

        protected override bool ProcessCmdKey(ref System.Windows.Forms.Message msg, System.Windows.Forms.Keys keyData)
        {
            // let focused control check key input first
            if (Control.ModifierKeys.CompareTo(Keys.None) == 0)
                return base.ProcessCmdKey(ref msg, keyData);

            // let global handler check key input second
            HotKeyAction hka = Util.HotKeys(keyData);

            // Only reached when a modifier key is held; plain keys went straight to the base
            // handler above, so they are never looked up as hotkeys.
            switch (hka)
            {
                #region esc
                // Goes through the Closing handler, so unsaved changes still get the save prompt.
                case HotKeyAction.CloseForm:
                    this.Close();
                    return true;
                #endregion
                default:
                    //not handled here so pass on
                    return base.ProcessCmdKey(ref msg, keyData);
            }
        }
        #endregion
    }//eoc
}//eons
