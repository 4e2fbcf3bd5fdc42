/*
 * Handles the work order form's toolbar and button actions, resizes its field panels to fit, and
 * fills its drop-down lists. The same `workorder` object feeds the window title, the toolbar
 * visibility, the lists and the read-only state. RecordUpdate first pushes pending grid edits into
 * that object, then saves, deletes or prompts, depending on the action type. It returns true when
 * the caller may go on and false when the form should stay open. SetReadOnly caches the state it
 * last applied in `m_readOnlyApplied`, so a call that is not forced and asks for the same state
 * does nothing.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Data.SqlClient;
using GARRATO.GarroNex.BLL;
using GARRATO.WinForm.Controls;
using Microsoft.VisualBasic;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win;


namespace GarroNex
{
	public partial class WorkorderFormLite : Form
	{ 
		#region actionbar operations

		/// <summary>
		/// Opens the category list as a modal dialog, starting on the current combo value. If the
		/// dialog reports changes, the category ID is cleared before comboEditor1 is refilled, then
		/// set to the dialog's selection. The cast to Guid throws if SelectedRecordID is null or
		/// holds something other than a Guid.
		/// </summary>
		private void CategoryEdit_Click(System.Object sender, System.EventArgs e) {
			GenericListForm listForm = new GenericListForm();
			GARRATO.GarroNex.BLL.WorkorderCategories categories = GARRATO.GarroNex.BLL.WorkorderCategories.GetItems();
			listForm.SelectedRecordID = this.comboEditor1.Value;
			listForm.GridDataSource = categories;
			listForm.ShowDialog();
			if (listForm.ChangesMade) {
				this.workorder.WorkorderCategoryID = System.Guid.Empty;
				Util.FillGZComboBoxWithNameIDList(global::A.W.A(36292), this.comboEditor1, false, System.Guid.Empty, false);
				this.workorder.WorkorderCategoryID = (System.Guid)listForm.SelectedRecordID;
			}
		}

		/// <summary>
		/// Works like CategoryEdit_Click, but for the service status list, comboEditor2 and
		/// WorkorderService.WorkorderStatusID. The status ID is cleared before the refill and
		/// restored after it, in the same order.
		/// </summary>
		private void StatusEdit_Click(System.Object sender, System.EventArgs e) {
			GenericListForm listForm = new GenericListForm();
			GARRATO.GarroNex.BLL.WorkorderStatuses statuses = GARRATO.GarroNex.BLL.WorkorderStatuses.GetItems();
			listForm.SelectedRecordID = this.comboEditor2.Value;
			listForm.GridDataSource = statuses;
			listForm.ShowDialog();
			if (listForm.ChangesMade) {
				this.workorder.WorkorderService.WorkorderStatusID = System.Guid.Empty;
				Util.FillGZComboBoxWithNameIDList(global::A.W.A(36327), this.comboEditor2, false, System.Guid.Empty, false);
				this.workorder.WorkorderService.WorkorderStatusID = (System.Guid)listForm.SelectedRecordID;
			}
		}

		/// <summary>
		/// Grows the name editor and its panel by 80 pixels while the editor has focus;
		/// NameBox_Leave takes the 80 back. Template work orders skip both steps. If IsTemplate
		/// changed between enter and leave, the heights would drift by 80.
		/// </summary>
		private void NameBox_Enter(System.Object sender, System.EventArgs e) {
			if (this.workorder.IsTemplate) {
				return;
			}
			this.textEditor1.Height += 80;
			this.panel1.Height += 80;
		}

		private void NameBox_Leave(System.Object sender, System.EventArgs e) {
			if (this.workorder.IsTemplate) {
				return;
			}
			this.textEditor1.Height -= 80;
			this.panel1.Height -= 80;
		}
		#endregion

		#region form methods/events handlers
		/// <summary>
		/// Splits panel1 into three equal columns, then sizes the label and editor pairs inside
		/// each column. Example: panel1 width 900 gives panelWidth 300, labelWidth 100 and
		/// editorWidth 200 - 16 = 184, so label10 and label8 are 284 wide. Nothing is resized while
		/// the window is minimized.
		/// </summary>
		private void Workorder_FormShown(System.Object sender, System.EventArgs e) {
			if (this.WindowState == FormWindowState.Minimized) {
				return;
			}
			int panelWidth = this.panel1.Width/3;
			this.panel4.Width = panelWidth;
			this.panel5.Width = panelWidth;
			this.panel6.Width = panelWidth;
			int labelWidth = panelWidth/3;
			int editorWidth = panelWidth - labelWidth;
			editorWidth -= 16;
			this.label10.Width = labelWidth + editorWidth;
			this.label6.Width = labelWidth;
			this.textEditor7.Left = labelWidth;
			this.textEditor7.Width = editorWidth;
			this.label8.Width = labelWidth + editorWidth;
			this.comboEditor3.Left = labelWidth;
			this.comboEditor3.Width = editorWidth;
			this.label2.Width = labelWidth;
			this.textEditor3.Left = labelWidth;
			this.textEditor3.Width = editorWidth;
			this.ultraButton2.Width = labelWidth;
			this.comboEditor1.Left = labelWidth;
			this.comboEditor1.Width = editorWidth;
			// The editors below are 8 pixels wider than the ones above; in the example they are
			// 192 wide instead of 184.
			editorWidth += 8;
			this.label3.Width = labelWidth;
			this.textEditor4.Left = labelWidth;
			this.textEditor4.Width = editorWidth;
			this.label5.Width = labelWidth;
			this.textEditor6.Left = labelWidth;
			this.textEditor6.Width = editorWidth;
			this.label1.Width = labelWidth;
			this.textEditor2.Left = labelWidth;
			this.textEditor2.Width = editorWidth;
		}

		/// <summary>
		/// Uses the same three-column split as Workorder_FormShown, applied to panel2. There is no
		/// +8 step here, so all three editors get the same width, panelWidth - panelWidth/3 - 16.
		/// </summary>
		private void ServiceSubForm_FormShown(System.Object sender, System.EventArgs e) {
			if (this.WindowState == FormWindowState.Minimized) {
				return;
			}
			int panelWidth = this.panel2.Width/3;
			this.panel7.Width = panelWidth;
			this.panel8.Width = panelWidth;
			this.panel9.Width = panelWidth;
			int labelWidth = panelWidth/3;
			int editorWidth = panelWidth - labelWidth;
			editorWidth -= 16;
			this.ultraButton3.Width = labelWidth;
			this.comboEditor2.Left = labelWidth;
			this.comboEditor2.Width = editorWidth;
			this.label4.Width = labelWidth;
			this.textEditor5.Left = labelWidth;
			this.textEditor5.Width = editorWidth;
			this.label9.Width = labelWidth;
			this.dateTimePicker2.Left = labelWidth;
			this.dateTimePicker2.Width = editorWidth;
		}

		/// <summary>
		/// Refreshes the window title, the toolbar visibility and the editor tooltips from
		/// `workorder`. When a part was just added by barcode, it clears that flag, puts the grid's
		/// add-row cell into edit mode and returns without the refresh.
		/// </summary>
		private void InitLines() {
			if (this.m_partAddedByBarcode) {
				this.m_partAddedByBarcode = false;
				this.dataGrid1.Rows.TemplateAddRow.Cells[global::A.W.A(36358)].Activate();
				this.dataGrid1.PerformAction(UltraGridAction.EnterEditMode);
				return;
			}
			// Shows the current working date and time from DBUtil as a toolbar caption.
			this.ultraToolbarsManager1.Tools[global::A.W.A(31633)].SharedProps.Caption = GARRATO.GarroNex.BLL.DBUtil.CurrentWorkingDateTime.ToString();
			if (this.flag4) {
				this.flag4 = false;
			}
			this.ultraToolbarsManager1.Tools[global::A.W.A(4855)].SharedProps.Visible = !this.workorder.IsTemplate;
			// Each work order type gets its own localized title. When the type's number is
			// non-zero, a separator and the number are appended; when it is 0, only the label is
			// shown. Types not listed keep the current title.
			switch (this.workorder.WorkorderType) {
				default:
					break;
				case WorkorderTypes.Service:
					if (this.workorder.WorkorderService.ServiceNumber != 0) {
						this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36365)) + global::A.W.A(21020) + this.workorder.WorkorderService.ServiceNumber.ToString();
						break;
					}
					this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36365));
					break;
				case WorkorderTypes.PreventiveMaintenance:
					if (this.workorder.WorkorderPreventiveMaintenance.PreventiveMaintenanceNumber != 0) {
						this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36402)) + global::A.W.A(21020) + this.workorder.WorkorderPreventiveMaintenance.PreventiveMaintenanceNumber.ToString();
						break;
					}
					this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36402));
					break;
				case WorkorderTypes.Quote:
					if (this.workorder.WorkorderQuote.QuoteNumber != 0) {
						this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36467)) + global::A.W.A(21020) + this.workorder.WorkorderQuote.QuoteNumber.ToString();
						break;
					}
					this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36467));
					break;
				case WorkorderTypes.TemplateService:
					if (this.workorder.WorkorderService.ServiceNumber != 0) {
						this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36500)) + global::A.W.A(21020) + this.workorder.WorkorderService.ServiceNumber.ToString();
						break;
					}
					this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36500));
					break;
				case WorkorderTypes.TemplatePreventiveMaintenance:
					if (this.workorder.WorkorderPreventiveMaintenance.PreventiveMaintenanceNumber != 0) {
						this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36553)) + global::A.W.A(21020) + this.workorder.WorkorderPreventiveMaintenance.PreventiveMaintenanceNumber.ToString();
						break;
					}
					this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36553));
					break;
				case WorkorderTypes.TemplateQuote:
					if (this.workorder.WorkorderQuote.QuoteNumber != 0) {
						this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36634)) + global::A.W.A(21020) + this.workorder.WorkorderQuote.QuoteNumber.ToString();
						break;
					}
					this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36634));
					break;
			}
			// One tool shows only for service work orders outside Lite mode; the next shows for
			// service work orders and service templates.
			this.ultraToolbarsManager1.Tools[global::A.W.A(32043)].SharedProps.Visible = (this.workorder.IsServiceWorkorder==true && AyaBizUtils.Lite==false);
			this.ultraToolbarsManager1.Tools[global::A.W.A(32268)].SharedProps.Visible = (this.workorder.IsServiceWorkorder == true || this.workorder.IsServiceTemplateWorkorder == true);
			// Each tooltip is set to its editor's text at the time of this call. It is not updated
			// again until InitLines runs.
			this.ultraToolTipManager.GetUltraToolTip(this.textEditor3).ToolTipText = this.textEditor3.Text;
			this.ultraToolTipManager.GetUltraToolTip(this.textEditor2).ToolTipText = this.textEditor2.Text;
			this.ultraToolTipManager.GetUltraToolTip(this.textEditor4).ToolTipText = this.textEditor4.Text;
			this.ultraToolTipManager.GetUltraToolTip(this.textEditor6).ToolTipText = this.textEditor6.Text;
			this.ultraToolTipManager.GetUltraToolTip(this.textEditor7).ToolTipText = this.textEditor7.Text;
		}

	
        /// <summary>
        /// Runs InitLines whenever this validation fires, unless flag5 is set.
        /// </summary>
        private void ServiceSubForm_Validating(System.Object sender, System.EventArgs e) {
            if (!this.flag5) {
                this.InitLines();
            }
        }

		/// <summary>
		/// Does nothing when no client is set. Otherwise it loads the client by ID and shows it in
		/// a modal ClientInfoForm.
		/// </summary>
		private void ClientInfo_Click(System.Object sender, System.EventArgs e) {
			if (this.workorder.ClientID == System.Guid.Empty) {
				return;
			}
			ClientInfoForm clientForm = new ClientInfoForm();
			clientForm.ClientToEdit = GARRATO.GarroNex.BLL.Client.GetItem(this.workorder.ClientID);
			clientForm.Visible = false;
			clientForm.ShowDialog();
		}

		#endregion

		/// <summary>
		/// Carries out the save, delete or prompt action for the form. A true result lets the
		/// caller go on, and false keeps the form open. SaveAndNew and any unlisted action fall
		/// through to the final return false.
		/// </summary>
		private bool RecordUpdate(RecordActionType actionType) {
			// Moves focus to a button first, so the editor being typed in can give up its pending
			// value before the grids are flushed.
			this.ultraButton2.Focus();
			try {
                // Commits pending cell edits in all four grids into the bound objects. If any of
                // them throws, nothing is saved and the method returns false.
                this.dataGrid.UpdateData();
                this.ultraGrid7.UpdateData();
                this.dataGrid1.UpdateData();
                this.dataGrid2.UpdateData();
			}
			catch {
				return false;
			}
			try {
				switch (actionType) {
					  default:
						break;
					// Delete asks for confirmation first, and any answer other than Yes keeps the
					// form open. A failure in delete or save is reported as an SQL error and
					// returns false.
					case RecordActionType.DeleteAndExit:
						if (Util.PromptForDeleteWorkorder() != DialogResult.Yes) {
							return false;
						}
						try {
							this.workorder.ApplyEdit();
							this.workorder.Delete();
							this.workorder.Save();
							this.workorderUpdated.Invoke(this, null);
						}
						catch(System.Exception deleteError) {
							Util.ReportSQLError(deleteError);
							return false;
						}
						// Setting `m_closingWithoutPrompt` before Close stops the form from asking
						// to save a record that is already gone.
						this.m_closingWithoutPrompt = true;
						this.Close();
						this.m_ChangesMade = true;
						return true;
					// If the work order can be saved, it is saved and the form closes. If it has
					// unsaved changes that cannot be saved, the user chooses between discarding
					// them, which closes the form, and staying. An unchanged work order just
					// closes.
					case RecordActionType.SaveAndExit:
						if (this.workorder.IsSavable) {
							this.workorder.ApplyEdit();
							this.workorder.Save();
							this.workorderUpdated.Invoke(this, null);
							this.m_closingWithoutPrompt = true;
							this.m_ChangesMade = true;
							this.Close();
							return true;
						}
						if (this.workorder.IsDirty) {
							if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes) {
								this.m_closingWithoutPrompt = true;
								this.Close();
								return true;
							}
							return false;
						}
						this.m_closingWithoutPrompt = true;
						this.Close();
						return true;
					case RecordActionType.SaveOnly:
						if (this.workorder.IsSavable) {
							this.workorder.ApplyEdit();
							// Save returns the saved object, so the field is replaced with it and
							// the controls are bound again to the new instance.
							this.workorder = (GARRATO.GarroNex.BLL.Workorder)this.workorder.Save();
							this.BindData();
							this.workorderUpdated.Invoke(this, null);
							// Re-evaluates the editable service rows after the save. A row whose
							// flag cell is true is disabled and greyed out; otherwise it stays
							// editable in normal text color. Rows that are not AllowEdit are
							// skipped.
							foreach (UltraGridRow serviceRow in this.dataGrid1.Rows) 
							{
								if (serviceRow.Activation != Activation.AllowEdit)
								{
									continue;
								}
								if ((bool)serviceRow.Cells[global::A.W.A(36215)].Value) 
								{
									serviceRow.Activation = Activation.Disabled;
									serviceRow.Appearance.ForeColor = SystemColors.GrayText;
								}
								else
								{
									serviceRow.Activation = Activation.AllowEdit;
									serviceRow.Appearance.ForeColor = SystemColors.ControlText;
								}
							}
							// Runs only when the part grid has this column. In rows whose ID cell
							// is Guid.Empty, the column's cell is activate-only while the row
							// object is new or dirty, and disabled otherwise.
							if (this.ultraGrid7.DisplayLayout.Bands[0].Columns.Exists(global::A.W.A(36256))) 
							{
								foreach (UltraGridRow partRow in this.ultraGrid7.Rows)
								{
									if ((Guid)partRow.Cells[global::A.W.A(36265)].Value == System.Guid.Empty)
									{
										CSLA.BusinessBase item = (CSLA.BusinessBase)partRow.ListObject;
										if (item.IsDirty || item.IsNew)
										{
											partRow.Cells[global::A.W.A(36256)].Activation = Activation.ActivateOnly;
										}
										else
										{
											partRow.Cells[global::A.W.A(36256)].Activation = Activation.Disabled;
										}
									}
								}
							}
							this.m_ChangesMade = true;
							return true;
						}
						// A work order that cannot be saved is left unsaved here, but SaveOnly
						// still reports true.
						return true;
					// Returns true at once when there is nothing to save. Cancel returns false,
					// and No returns true without saving. Yes saves when possible; a dirty work
					// order that cannot be saved leaves the choice to
					// PromptForBrokenRulesCancelSave.
					case RecordActionType.PromptToSave:
						if (!this.workorder.IsDirty) {
							return true;
						}
						DialogResult saveChoice = Util.PromptForSave();
						if (saveChoice == DialogResult.Cancel) {
							return false;
						}
						if (saveChoice != DialogResult.Yes) {
							return true;
						}
						if (this.workorder.IsSavable) {
							this.workorder.ApplyEdit();
							this.workorder.Save();
							this.workorderUpdated.Invoke(this, null);
							this.m_ChangesMade = true;
							return true;
						}
						if (!this.workorder.IsDirty) {
							return true;
						}
						return Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes;
					case RecordActionType.SaveAndNew:
						break;
				}
			}
			catch (Exception ex) {
				// Unwraps one level of InnerException. A concurrency error shows its message,
				// closes the form without a prompt and returns false. Every other error is
				// rethrown with its original stack trace.
				Exception cause = ex;
				if (ex.InnerException != null) {
					cause = ex.InnerException;
				}
				if (cause is AyConcurrencyException) {
					System.Windows.Forms.MessageBox.Show(cause.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
					this.m_closingWithoutPrompt = true;
					this.Close();
					return false;
				}
				throw;
			}
			return false;
		}

		/// <summary>
		/// Refills the category combo using the same call that CategoryEdit_Click makes after
		/// changes, passing false and Guid.Empty rather than the current category ID.
		/// </summary>
		private void LoadCategoryList() {
			Util.FillGZComboBoxWithNameIDList(global::A.W.A(36292), this.comboEditor1, false, System.Guid.Empty, false);
		}

		private void LoadTaxCodeList() {
			Util.FillGZComboBoxWithNameIDList(global::A.W.A(9116), this.comboEditor3, false, System.Guid.Empty, true);
		}

		/// <summary>
		/// Fills the combos using the work order's current values as arguments. The tax code combo
		/// is filled with RegionID only for templates, and the status combo only for the Service
		/// type.
		/// </summary>
		private void LoadLists() {
			Util.FillGZComboBoxWithNameIDList(global::A.W.A(36292), this.comboEditor1, true, this.workorder.WorkorderCategoryID, false);
			if (this.workorder.IsTemplate == true) {
				Util.FillGZComboBoxWithNameIDList(global::A.W.A(9116), this.comboEditor3, true, this.workorder.RegionID, true);
			}
			if (this.workorder.WorkorderType != WorkorderTypes.Service) {
				return;
			}
			Util.FillGZComboBoxWithNameIDList(global::A.W.A(36327), this.comboEditor2, false, this.workorder.WorkorderService.WorkorderStatusID, false);
		}

		/// <summary>
		/// A completed or closed work order, or ReadOnly rights, makes the form read-only. The
		/// force flag makes SetReadOnly apply its state even if it matches the cached one.
		/// </summary>
		private void SetReadOnlyState() {
			if (this.workorder.ServiceCompleted || this.workorder.Closed || this.workorder.Rights == SecurityLevelTypes.ReadOnly) {
				this.SetReadOnly(true, true);
			}
			else {
				this.SetReadOnly(false, true);
			}
			// Runs after SetReadOnly, so this rights check has the final say over this tool's
			// visibility, overriding the IsTemplate-based value that InitLines sets.
			this.ultraToolbarsManager1.Tools[global::A.W.A(4855)].SharedProps.Visible = AyaBizUtils.Right(global::A.W.A(8474)) > 1;
		}

		/// <summary>
		/// Applies read-only or editable state to the toolbar, the controls and the grids, and
		/// caches the result in `m_readOnlyApplied`.
		/// </summary>
		private void SetReadOnly(bool readOnly, bool force) {
			if (!force && this.m_readOnlyApplied == readOnly) {
				return;
			}
			this.ultraToolbarsManager1.BeginUpdate();
			// Every tool is made visible first, and the lines below then hide tools according to
			// rights and state. Inside BeginUpdate and EndUpdate the toolbar redraws once.
			foreach (ToolBase tool in this.ultraToolbarsManager1.Tools) {
				tool.SharedProps.Visible = true;
			}
			this.ultraToolbarsManager1.Tools[global::A.W.A(5090)].SharedProps.Visible = false;
			bool canSave = true;
			// This comparison depends on the order of the SecurityLevelTypes values; any level
			// below ReadWrite hides the two save tools.
			if (this.workorder.Rights < SecurityLevelTypes.ReadWrite) {
				canSave = false;
			}
			this.ultraToolbarsManager1.Tools[global::A.W.A(4730)].SharedProps.Visible = canSave;
			this.ultraToolbarsManager1.Tools[global::A.W.A(5012)].SharedProps.Visible = canSave;
			this.ultraToolbarsManager1.Tools[global::A.W.A(31957)].SharedProps.Visible = AyaBizUtils.Right(global::A.W.A(36683)) > 1;
			// In read-only mode, this tool is added to the first toolbar, with multiple instances
			// turned off.
			if (readOnly) {
				this.ultraToolbarsManager1.Tools[global::A.W.A(5090)].SharedProps.AllowMultipleInstances = false;
				this.ultraToolbarsManager1.Toolbars[0].Tools.AddTool(global::A.W.A(5090));
			}
			// The delete tool shows only when the form is editable, the work order is open and the
			// rights are exactly ReadWriteDelete.
			bool hideDelete = readOnly || this.workorder.Closed || this.workorder.Rights != SecurityLevelTypes.ReadWriteDelete;
			this.ultraToolbarsManager1.Tools[global::A.W.A(5049)].SharedProps.Visible = !hideDelete;
			this.ultraToolbarsManager1.EndUpdate();
			Util.SetAccess(readOnly, this, this.workorder.Rights == SecurityLevelTypes.ReadWrite);
			// Both editors are read-only by default. The switch below reopens the status combo for
			// ReadWrite and ReadWriteDelete on open work orders. textEditor5 becomes editable only
			// once the service is completed.
			this.textEditor1.ReadOnly = true;
			this.textEditor5.ReadOnly = true;
			if (!this.workorder.Closed) {
				switch (this.workorder.Rights) {
					default:
						break;
					case SecurityLevelTypes.ReadWrite:
						this.comboEditor2.ReadOnly = false;
						this.textEditor5.ReadOnly = !this.workorder.ServiceCompleted;
						break;
					case SecurityLevelTypes.ReadWriteDelete:
						this.textEditor5.ReadOnly = !this.workorder.ServiceCompleted;
						this.comboEditor2.ReadOnly = false;
						break;
				}
			}
			// checkEditor3 is shown and checkEditor4 hidden by default. A service work order that
			// can be reopened swaps them, enabling checkEditor4.
			this.checkEditor3.Enabled = this.workorder.IsCloseAllowed;
			this.checkEditor2.Enabled = this.workorder.IsServiceCompletedEditable;
			this.m_readOnlyApplied = readOnly;
			this.checkEditor3.Visible = true;
			this.checkEditor4.Visible = false;
			if (this.workorder.IsServiceWorkorder && this.workorder.IsReopenAllowed) {
				this.checkEditor3.Visible = false;
				this.checkEditor4.Enabled = true;
				this.checkEditor4.Visible = true;
			}
			if (AyaBizUtils.Lite) {
				// The three grids are sized from the first row of dataGrid, so dataGrid must have at least one
				// row here.
				int gridHeight = this.dataGrid.Rows[0].Height * 4;
				this.dataGrid.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
				this.dataGrid.DisplayLayout.Override.RowSelectors = DefaultableBoolean.False;
				this.dataGrid.DisplayLayout.BorderStyle = UIElementBorderStyle.None;
				// The same border style value, 9, is applied to the header of each of the three
				// grids.
				this.dataGrid.DisplayLayout.Override.BorderStyleHeader = (UIElementBorderStyle)9;
				this.dataGrid.DisplayLayout.Override.HeaderAppearance.TextHAlign = HAlign.Left;
				this.dataGrid.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.Default;
				this.panel3.Height = gridHeight;
				this.ultraGrid7.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
				this.ultraGrid7.DisplayLayout.Override.RowSelectors = DefaultableBoolean.False;
				this.ultraGrid7.DisplayLayout.BorderStyle = UIElementBorderStyle.None;
				this.ultraGrid7.DisplayLayout.Override.BorderStyleHeader = (UIElementBorderStyle)9;
				this.ultraGrid7.DisplayLayout.Override.HeaderAppearance.TextHAlign = HAlign.Left;
				this.ultraGrid7.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.Default;
				this.ultraGrid7.Height = gridHeight;
				this.dataGrid2.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
				this.dataGrid2.DisplayLayout.Override.RowSelectors = DefaultableBoolean.False;
				this.dataGrid2.DisplayLayout.BorderStyle = UIElementBorderStyle.None;
				this.dataGrid2.DisplayLayout.Override.BorderStyleHeader = (UIElementBorderStyle)9;
				this.dataGrid2.DisplayLayout.Override.HeaderAppearance.TextHAlign = HAlign.Left;
				this.dataGrid2.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.Default;
				this.dataGrid2.Height = gridHeight;
			}
		}

	}
}
