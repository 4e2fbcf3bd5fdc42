/*
 * Edits one Report record in a small dialog. On_Load checks the user's right level, fills the
 * region and language combos, binds the editors to the Report and then sets which tools are
 * visible. Toolbar clicks and the Closing event both go through PrepForAction, which applies,
 * saves or deletes the Report and decides whether the form may close. _deleteCanceled is shared
 * between PrepForAction and On_Closing so the save prompt is skipped once an outcome is chosen.
 * _madeChanges tells the caller, through ChangesMade, that something was saved or deleted.
 */
using System;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using GARRATO.Profile;
using log4net;

namespace GarroNex
{
    /// <summary>
    /// Summary description for ReportInfoForm.
    /// </summary>
    public class ReportInfoForm : System.Windows.Forms.Form
    {
        /// <summary>
        /// Rights are compared as an ordered scale, where a higher value includes the lower levels.
        /// </summary>
        private const int RIGHT_READONLY = 2;
        private const int RIGHT_CHANGE = 3;
        /// <summary>
        /// In On_Load only a right equal to RIGHT_CREATE shows the delete tool, while RIGHT_CHANGE
        /// or above shows the layout export tool.
        /// </summary>
        private const int RIGHT_CREATE = 4;

        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager _tbMain;
        private System.Windows.Forms.Panel _panelFields;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _dockLeft;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _dockRight;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _dockTop;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _dockBottom;
        private System.Windows.Forms.SaveFileDialog _saveLayout;
        private System.Windows.Forms.ErrorProvider _errors;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor _editName;
        private Infragistics.Win.Misc.UltraLabel _labName;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor _editForecasting;
        /// <summary>
        /// Placed at a negative x in InitializeComponent, so it sits outside the visible client
        /// area, yet LoadControlBindings still binds it to a Report property.
        /// </summary>
        private System.Windows.Forms.CheckBox _labLayout;
        private GARRATO.WinForm.Controls.GZUltraComboEditor _editRegion;
        private Infragistics.Win.Misc.UltraLabel _labRegion;
        private GARRATO.WinForm.Controls.GZUltraComboEditor _editLanguage;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Assigned by the caller through ReportToEdit and replaced by the instance that Save()
        /// returns in the SaveOnly and PromptToSave paths.
        /// </summary>
        private GARRATO.GarroNex.BLL.Report _reportToEdit;
        private bool _madeChanges = false;
        /// <summary>
        /// When true, On_Closing skips PromptToSave; PrepForAction sets it just before calling
        /// Close() in the delete and save-and-exit paths.
        /// </summary>
        private bool _deleteCanceled = false;

        public ReportInfoForm()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar _toolbarsMainToolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar(A.W.A(48747));
			Infragistics.Win.UltraWinToolbars.ButtonTool _toolMainToolbarSaveAndReturn = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(5012));
			Infragistics.Win.UltraWinToolbars.ButtonTool _toolMainToolbarHelp = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(129364));
			Infragistics.Win.UltraWinToolbars.ButtonTool _toolMainToolbarDelete = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(5049));
			Infragistics.Win.UltraWinToolbars.ButtonTool ultraButtonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(5049));
			Infragistics.Win.Appearance _toolAppearanceDelete32 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance _toolAppearanceDelete16 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool ultraButtonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(5012));
			Infragistics.Win.UltraWinToolbars.ButtonTool ultraButtonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(129364));
			this._tbMain = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this._panelFields = new System.Windows.Forms.Panel();
			this._editRegion = new GARRATO.WinForm.Controls.GZUltraComboEditor();
			this._labRegion = new Infragistics.Win.Misc.UltraLabel();
			this._editForecasting = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this._editName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this._labName = new Infragistics.Win.Misc.UltraLabel();
			this._dockLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._dockRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._dockTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._dockBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._saveLayout = new System.Windows.Forms.SaveFileDialog();
			this._errors = new System.Windows.Forms.ErrorProvider(this.components);
			this._labLayout = new System.Windows.Forms.CheckBox();
			this._editLanguage = new GARRATO.WinForm.Controls.GZUltraComboEditor();
			this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
			((System.ComponentModel.ISupportInitialize)(this._tbMain)).BeginInit();
			this._panelFields.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._editRegion)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._editName)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._errors)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._editLanguage)).BeginInit();
			this.SuspendLayout();
			// 
			// _tbMain
			// 
			this._tbMain.DesignerFlags = 1;
			this._tbMain.DockWithinContainer = this;
			this._tbMain.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			_toolbarsMainToolbar.DockedColumn = 0;
			_toolbarsMainToolbar.DockedRow = 0;
			_toolbarsMainToolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																												 _toolMainToolbarSaveAndReturn,
																												 _toolMainToolbarHelp,
																												 _toolMainToolbarDelete});
			_toolbarsMainToolbar.Text = A.W.A(48747);
			this._tbMain.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
																								   _toolbarsMainToolbar});
			this._tbMain.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			this._tbMain.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			this._tbMain.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			_toolAppearanceDelete32.Image = A.B.Delete32;
			ultraButtonTool3.SharedProps.AppearancesLarge.Appearance = _toolAppearanceDelete32;
			_toolAppearanceDelete16.Image = A.B.Delete16;
			ultraButtonTool3.SharedProps.AppearancesSmall.Appearance = _toolAppearanceDelete16;
			ultraButtonTool3.SharedProps.Caption = A.W.A(5049);
			ultraButtonTool4.SharedProps.Caption = A.W.A(5012);
			ultraButtonTool4.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			ultraButtonTool5.SharedProps.Caption = A.W.A(129364);
			ultraButtonTool5.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			this._tbMain.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																							 ultraButtonTool3,
																							 ultraButtonTool4,
																							 ultraButtonTool5});
			this._tbMain.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.OnMainToolbarClick);
			// 
			// _panelFields
			// 
			this._panelFields.Controls.Add(this._editLanguage);
			this._panelFields.Controls.Add(this.ultraLabel1);
			this._panelFields.Controls.Add(this._editRegion);
			this._panelFields.Controls.Add(this._labRegion);
			this._panelFields.Controls.Add(this._editForecasting);
			this._panelFields.Controls.Add(this._editName);
			this._panelFields.Controls.Add(this._labName);
			this._panelFields.Cursor = System.Windows.Forms.Cursors.Default;
			this._panelFields.Dock = System.Windows.Forms.DockStyle.Fill;
			this._panelFields.Location = new System.Drawing.Point(0, 27);
			this._panelFields.Name = A.W.A(129421);
			this._panelFields.Size = new System.Drawing.Size(343, 196);
			this._panelFields.TabIndex = 0;
			// 
			// _editRegion
			// 
			this._editRegion.AllowEmptySelection = false;
			this._editRegion.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this._editRegion.Location = new System.Drawing.Point(3, 72);
			this._editRegion.Name = A.W.A(6365);
			this._editRegion.Size = new System.Drawing.Size(332, 21);
			this._editRegion.TabIndex = 143;
			this._editRegion.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.On_RegionNeedData);
			// 
			// _labRegion
			// 
			this._labRegion.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this._labRegion.Location = new System.Drawing.Point(3, 57);
			this._labRegion.Name = A.W.A(6382);
			this._labRegion.Size = new System.Drawing.Size(332, 16);
			this._labRegion.TabIndex = 144;
			this._labRegion.Tag = "";
			this._labRegion.Text = A.W.A(6405);
			this._labRegion.WrapText = false;
			// 
			// _editForecasting
			// 
			this._editForecasting.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this._editForecasting.Location = new System.Drawing.Point(4, 166);
			this._editForecasting.Name = A.W.A(6111);
			this._editForecasting.Size = new System.Drawing.Size(327, 16);
			this._editForecasting.TabIndex = 95;
			this._editForecasting.Tag = "";
			this._editForecasting.Text = A.W.A(129472);
			// 
			// _editName
			// 
			this._editName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this._editName.Location = new System.Drawing.Point(3, 20);
			this._editName.Name = A.W.A(6018);
			this._editName.Size = new System.Drawing.Size(333, 21);
			this._editName.TabIndex = 93;
			// 
			// _labName
			// 
			this._labName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this._labName.Location = new System.Drawing.Point(3, 4);
			this._labName.Name = A.W.A(6428);
			this._labName.Size = new System.Drawing.Size(333, 16);
			this._labName.TabIndex = 94;
			this._labName.Tag = "";
			this._labName.Text = A.W.A(128650);
			// 
			// _dockLeft
			// 
			this._dockLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._dockLeft.BackColor = System.Drawing.SystemColors.Control;
			this._dockLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._dockLeft.ForeColor = System.Drawing.SystemColors.ControlText;
			this._dockLeft.Location = new System.Drawing.Point(0, 27);
			this._dockLeft.Name = A.W.A(129517);
			this._dockLeft.Size = new System.Drawing.Size(0, 196);
			this._dockLeft.ToolbarsManager = this._tbMain;
			// 
			// _dockRight
			// 
			this._dockRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._dockRight.BackColor = System.Drawing.SystemColors.Control;
			this._dockRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._dockRight.ForeColor = System.Drawing.SystemColors.ControlText;
			this._dockRight.Location = new System.Drawing.Point(343, 27);
			this._dockRight.Name = A.W.A(129596);
			this._dockRight.Size = new System.Drawing.Size(0, 196);
			this._dockRight.ToolbarsManager = this._tbMain;
			// 
			// _dockTop
			// 
			this._dockTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._dockTop.BackColor = System.Drawing.SystemColors.Control;
			this._dockTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._dockTop.ForeColor = System.Drawing.SystemColors.ControlText;
			this._dockTop.Location = new System.Drawing.Point(0, 0);
			this._dockTop.Name = A.W.A(129677);
			this._dockTop.Size = new System.Drawing.Size(343, 27);
			this._dockTop.ToolbarsManager = this._tbMain;
			// 
			// _dockBottom
			// 
			this._dockBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._dockBottom.BackColor = System.Drawing.SystemColors.Control;
			this._dockBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._dockBottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._dockBottom.Location = new System.Drawing.Point(0, 223);
			this._dockBottom.Name = A.W.A(129754);
			this._dockBottom.Size = new System.Drawing.Size(343, 0);
			this._dockBottom.ToolbarsManager = this._tbMain;
			// 
			// _errors
			// 
			this._errors.ContainerControl = this;
			// 
			// _labLayout
			// 
			this._labLayout.Location = new System.Drawing.Point(-280, 24);
			this._labLayout.Name = A.W.A(1614);
			this._labLayout.Size = new System.Drawing.Size(154, 24);
			this._labLayout.TabIndex = 6;
			// 
			// _editLanguage
			// 
			this._editLanguage.AllowEmptySelection = true;
			this._editLanguage.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this._editLanguage.Location = new System.Drawing.Point(4, 123);
			this._editLanguage.Name = A.W.A(129837);
			this._editLanguage.Size = new System.Drawing.Size(332, 21);
			this._editLanguage.TabIndex = 145;
			// 
			// ultraLabel1
			// 
			this.ultraLabel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ultraLabel1.Location = new System.Drawing.Point(4, 108);
			this.ultraLabel1.Name = A.W.A(129872);
			this.ultraLabel1.Size = new System.Drawing.Size(332, 16);
			this.ultraLabel1.TabIndex = 146;
			this.ultraLabel1.Tag = "";
			this.ultraLabel1.Text = A.W.A(129909);
			this.ultraLabel1.WrapText = false;
			// 
			// ReportInfoForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(343, 223);
			this.Controls.Add(this._labLayout);
			this.Controls.Add(this._panelFields);
			this.Controls.Add(this._dockLeft);
			this.Controls.Add(this._dockRight);
			this.Controls.Add(this._dockTop);
			this.Controls.Add(this._dockBottom);
			this.MaximumSize = new System.Drawing.Size(590, 250);
			this.MinimumSize = new System.Drawing.Size(351, 200);
			this.Name = A.W.A(129972);
			this.ShowInTaskbar = false;
			this.Text = A.W.A(130001);
			this.Load += new System.EventHandler(this.On_Load);
			this.Closing += new System.ComponentModel.CancelEventHandler(this.On_Closing);
			((System.ComponentModel.ISupportInitialize)(this._tbMain)).EndInit();
			this._panelFields.ResumeLayout(false);
			this._panelFields.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this._editRegion)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._editName)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._errors)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._editLanguage)).EndInit();
			this.ResumeLayout(false);

        }
        #endregion

        #region Main Toolbar

        /// <summary>
        /// Dispatches on the clicked tool's Key, compared with the same strings used to build the
        /// tools in InitializeComponent; a key that matches none of them does nothing.
        /// </summary>
        private void OnMainToolbarClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            string key = e.Tool.Key;
            if (key == A.W.A(5049))
            {
				PrepForAction(RecordActionType.DeleteAndExit);
            }
            else if (key == A.W.A(5012))
            {
				PrepForAction(RecordActionType.SaveOnly);
            }
            else if (key == A.W.A(129364))
            {
				// The layout is exported only after any pending edits are saved or discarded. If
				// the user cancels at the prompt, no file dialog is shown.
				if (!PrepForAction(RecordActionType.PromptToSave))
					return;

				// The suggested file name is read after PrepForAction may have replaced
				// _reportToEdit with the saved instance.
				_saveLayout.FileName = _reportToEdit.Name;
				// The filter is a localized prefix joined to a fixed suffix; FilterIndex is
				// 1-based, so 1 selects the first filter entry.
				_saveLayout.Filter = Util._ControlText.GetLocalizedText(A.W.A(97024)) + A.W.A(97083);
				_saveLayout.RestoreDirectory = true;
				_saveLayout.FilterIndex = 1;
				if (_saveLayout.ShowDialog() == DialogResult.OK)
					GARRATO.GarroNex.BLL.Report.ExportLayout(_reportToEdit.ID, _saveLayout.FileName);
            }
        }

        #endregion

        #region Properties

        /// <summary>
        /// After a save the getter returns the object Save() produced, not the instance the caller
        /// originally assigned.
        /// </summary>
        public GARRATO.GarroNex.BLL.Report ReportToEdit { get => _reportToEdit; set => _reportToEdit = value; }
        /// <summary>
        /// Stays false when the user closes without saving or deleting anything.
        /// </summary>
        public bool ChangesMade { get => _madeChanges; }

        #endregion

        #region Methods

        /// <summary>
        /// Returns true when the action went ahead or the user chose to continue, and false when
        /// the user cancelled or the delete failed. For example, a dirty report with PromptToSave
        /// and a Cancel answer returns false, so On_Closing sets e.Cancel and the form stays open.
        /// </summary>
        private bool PrepForAction(RecordActionType type)
        {
			// Moving focus to the label makes the control being edited lose focus and push its
			// value into the bound Report. This happens before IsSavable or IsDirty is checked.
			_labName.Focus();

			switch (type)
            {
            case RecordActionType.DeleteAndExit: 
				// Any answer other than Yes leaves the record untouched and returns false.
				DialogResult dr = Util.PromptForDelete();
				if (dr != DialogResult.Yes)
					return false;
				try
				{
					Report.DeleteItem(_reportToEdit.ID);
				}
				catch (Exception exp)
				{
					// A failed delete is reported and the form stays open with both flags
					// unchanged.
					Util.ReportSQLError(exp);
					return false;
				}
				// The flag is set before Close() so that On_Closing does not prompt to save a
				// record that has just been deleted.
				_deleteCanceled = true;
				Close();
				_madeChanges = true;
				return true;
            case RecordActionType.SaveAndExit:
				if (_reportToEdit.IsSavable)
				{
					_reportToEdit.ApplyEdit();
					CSLA.BusinessBase b = _reportToEdit.Save();
					_deleteCanceled = true;	//this prevents the save prompt during closing since they opted to save
					_madeChanges = true;
					Close();
					return true;
				}
				else
				{
					// IsSavable false with IsDirty true means edits that break rules; the user
					// decides whether to drop them and close.
					if (_reportToEdit.IsDirty)
					{
						if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
						{
							_deleteCanceled = true;	//this prevents the save prompt during closing since they opted not to save
							Close();
							return true;
						}
						else
							return false;
					}
					else
					{
						// Not savable and not dirty means there are no edits to lose, so the form
						// closes without asking.
						_deleteCanceled = true;
						Close();
						return true;
					}
				}
            case RecordActionType.SaveOnly:
				if (_reportToEdit.IsSavable)
				{
					_reportToEdit.ApplyEdit();
					// Save() returns a new Report instance, so the field is replaced and the
					// bindings are rebuilt. Otherwise the controls would stay bound to the stale
					// object.
					_reportToEdit = (Report)_reportToEdit.Save();
					LoadControlBindings();
					_madeChanges = true;
				}
				// This returns true even when the report is not savable. The form then stays open
				// with broken rules showing and nothing saved.
				return true;
            case RecordActionType.PromptToSave:
				// A report with no edits needs no prompt and falls straight to return true.
				if (_reportToEdit.IsDirty)
				{
					DialogResult dr2 = Util.PromptForSave();
					if (dr2 == DialogResult.Cancel)	//They have opted not to close - return
						return false;
					// A No answer skips this block and returns true without saving, so the caller
					// goes on to close or export.
					if (dr2 == DialogResult.Yes)	//They have opted to save at the prompt
					{
						if (_reportToEdit.IsSavable)
						{
							_reportToEdit.ApplyEdit();
							_reportToEdit = (Report)_reportToEdit.Save();
							LoadControlBindings();
							_madeChanges = true;
						}
						else
						{
							// Reached only when IsSavable is false. A dirty report lets the user
							// drop the invalid edits (true) or stay (false); otherwise execution
							// falls to return true.
							if (_reportToEdit.IsDirty)
							{
								//There are broken rules
								if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
									return true;
								else
									return false;
							}
						}
					}//They have opted not to save here - fall through to exit
				}
				return true;
            case RecordActionType.SaveAndNew:
				break;

            }
			// SaveAndNew, and any type not handled above, reports failure.
			return false;
        }

        #endregion

        #region Form Events

        private void On_Load(object sender, System.EventArgs e)
        {
			//set the busy cursor
            Cursor.Current = Cursors.WaitCursor;
			// The form is hidden while data, customization and localization load, and shown again
			// once they are done.
			this.Visible = false;

			this.Icon = A.B.ReportTemplate16icon;

			// A right below read-only means no access, so the form closes before any data is
			// loaded.
			if (AyaBizUtils.Right(A.W.A(8012)) < RIGHT_READONLY)
			{
				DialogResult result = System.Windows.Forms.MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText(A.W.A(51166)), Util._ControlText.GetLocalizedText(A.W.A(20629))));
				this.Close();
				return;
			}

			//Load data
			PopulateComboEditorWithObjectList();
            LoadControlBindings();
			Util.LoadFormCustomization(A.W.A(130024), this, _tbMain, false);
            Util.PluginInsertMenu(_tbMain, new Util.PluginMenuOptionData(true, RootObjectTypes.Report, _reportToEdit, null));

			Util.LocalizeHelperInsertMenu(_tbMain, this);
		  	Util.Localize( this);


			//reset the cursor
            Cursor.Current = Cursors.Default;
			// After the form is shown, a right below RIGHT_CHANGE makes it read-only, and the
			// third SetAccess argument is true below RIGHT_CREATE. For example, right 3 passes
			// false then true, hides delete (3 is not 4) and shows export (3 >= 3).
			this.Visible = true;

			//set access
			Util.SetAccess(AyaBizUtils.Right(A.W.A(8012)) < RIGHT_CHANGE, this, AyaBizUtils.Right(A.W.A(8012)) < RIGHT_CREATE);
			(_tbMain.Tools[A.W.A(5049)]).SharedProps.Visible = (AyaBizUtils.Right(A.W.A(8012)) == RIGHT_CREATE);
			(_tbMain.Tools[A.W.A(129364)]).SharedProps.Visible = (AyaBizUtils.Right(A.W.A(8012)) >= RIGHT_CHANGE);

			new A.S(this).A(A.S.R.B);

			//LITE SETTINGS - Some fields not used so hide them
			if (GARRATO.GarroNex.BLL.AyaBizUtils.Lite)
			{
				// In Lite mode the region and language editors and their labels are hidden, but
				// the bindings made in LoadControlBindings remain in place.
				_editRegion.Visible = false;
				_editLanguage.Visible = false;
				_labRegion.Visible =false;
				ultraLabel1.Visible = false;
			}
		}

		private void On_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// The save prompt is skipped when delete or save-and-exit has already decided the
			// outcome. If the user cancels the prompt, the form stays open.
			if (!_deleteCanceled)
			{
				if (!PrepForAction(RecordActionType.PromptToSave))
				{
					e.Cancel = true;
					return;
				}
			}
            // Customization is saved only when the close goes ahead, under the same key that
            // On_Load used to load it.
            Util.SaveFormCustomization(A.W.A(130024), this, _tbMain, false);
        }

        #endregion

        #region Bindings

        private void LoadControlBindings()
        {
            // This runs again after every SaveOnly, so it subscribes to the broken-rules list of
            // the new Report instance.
            _reportToEdit.GetBrokenRulesCollection().ListChanged += new System.ComponentModel.ListChangedEventHandler(this.On_BindRuleChange);

            Util.BindField( _editName, A.W.A(3803), _reportToEdit, A.W.A(4183));
			// The two checkbox controls share one editor-side property argument, and the two combo
			// editors share another.
			Util.BindField( _editForecasting, A.W.A(4041), _reportToEdit, A.W.A(8900));
			Util.BindField( _editRegion, A.W.A(3974), _reportToEdit, A.W.A(8786));
			// Language uses the same combo binding as region, but its editor allows an empty
			// selection. Region does not.
			Util.BindField( _editLanguage, A.W.A(3974), _reportToEdit, A.W.A(130045));
			Util.BindField( _labLayout, A.W.A(4041), _reportToEdit, A.W.A(4056));

            // This is called once directly so the error icons reflect the rules that are already
            // broken at load. The list-changed event only covers later changes.
            On_BindRuleChange(null, null);
        }

		/// <summary>
		/// Called both from the list-changed event and directly with null arguments, so it ignores
		/// sender and e and always reads the current _reportToEdit.
		/// </summary>
		private void On_BindRuleChange(object sender, System.ComponentModel.ListChangedEventArgs e)
		{
			Util.BrokenRuleFeedback(this, _reportToEdit, _errors);
		}


		private void PopulateComboEditorWithObjectList()
		{
			// The first fill passes the current RegionID so the selected region can be shown. The
			// full list is loaded on demand in On_RegionNeedData.
			Util.FillGZComboBoxWithNameIDList(  A.W.A(9116) ,_editRegion, true, Guid.Empty, true );

			GARRATO.GarroNex.BLL.GenericNVList lang = GARRATO.GarroNex.BLL.GenericNVList.GetList(A.W.A(55459),A.W.A(10003),A.W.A(10010),true,false,false);
			Util.ComboBeginUpdate(_editLanguage);
			foreach (System.Collections.DictionaryEntry nvItem in lang.BindableList)
			{
				// Each key must parse as a Guid, or new Guid throws a FormatException.
				_editLanguage.Items.Add(new Guid(nvItem.Key.ToString()), nvItem.Value.ToString());

			}
			Util.ComboEndUpdate(_editLanguage);
		}


		#endregion

		private void On_RegionNeedData()
		{
			// The on-demand fill passes false as the third argument where the first fill in
			// PopulateComboEditorWithObjectList passed true; the other arguments are the same.
			Util.FillGZComboBoxWithNameIDList(  A.W.A(9116) ,_editRegion, false, Guid.Empty, true );		
		}

    }
}
