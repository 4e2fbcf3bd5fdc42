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

		private void CategoryEdit_Click(System.Object sender, System.EventArgs e) {
			GenericListForm listForm = new GenericListForm();
			GARRATO.GarroNex.BLL.WorkorderCategories categories = GARRATO.GarroNex.BLL.WorkorderCategories.GetItems();
			listForm.SelectedRecordID = this.no.Value;
			listForm.GridDataSource = categories;
			listForm.ShowDialog();
			if (listForm.ChangesMade) {
				this.qi.WorkorderCategoryID = System.Guid.Empty;
				// The category list is reloaded because the list form may have added, renamed or
				// removed items. The id is cleared first and set again afterwards so the combo can
				// take the selection once it holds fresh items.
				Util.FillGZComboBoxWithNameIDList(global::A.W.A(36292), this.no, false, System.Guid.Empty, false);
				this.qi.WorkorderCategoryID = (System.Guid)listForm.SelectedRecordID;
			}
		}

		private void StatusEdit_Click(System.Object sender, System.EventArgs e) {
			GenericListForm listForm = new GenericListForm();
			GARRATO.GarroNex.BLL.WorkorderStatuses statuses = GARRATO.GarroNex.BLL.WorkorderStatuses.GetItems();
			listForm.SelectedRecordID = this.nu.Value;
			listForm.GridDataSource = statuses;
			listForm.ShowDialog();
			if (listForm.ChangesMade) {
				this.qi.WorkorderService.WorkorderStatusID = System.Guid.Empty;
				// Same reload-then-reselect order as for categories, here for the status list.
				Util.FillGZComboBoxWithNameIDList(global::A.W.A(36327), this.nu, false, System.Guid.Empty, false);
				this.qi.WorkorderService.WorkorderStatusID = (System.Guid)listForm.SelectedRecordID;
			}
		}

		private void NameBox_Enter(System.Object sender, System.EventArgs e) {
			if (this.qi.IsTemplate) {
				return;
			}
			// The name box grows by 80 while it has focus and shrinks by the same 80 on leave.
			// Both handlers must keep the same template check, or the heights drift apart.
			this.ng.Height += 80;
			this.na.Height += 80;
		}

		private void NameBox_Leave(System.Object sender, System.EventArgs e) {
			if (this.qi.IsTemplate) {
				return;
			}
			this.ng.Height -= 80;
			this.na.Height -= 80;
		}
		#endregion

		#region form methods/events handlers
		private void Workorder_FormShown(System.Object sender, System.EventArgs e) {
			if (this.WindowState == FormWindowState.Minimized) {
				return;
			}
			// The panel is split into three columns, and each column gets a one-third label and
			// the rest as editor. For example, a width of 900 gives columns of 300, labels of 100
			// and editors of 300-100-16=184. Integer division drops any remainder.
			int panelWidth = this.na.Width/3;
			this.nd.Width = panelWidth;
			this.ne.Width = panelWidth;
			this.nf.Width = panelWidth;
			int labelWidth = panelWidth/3;
			int editorWidth = panelWidth - labelWidth;
			editorWidth -= 16;
			this.os.Width = labelWidth + editorWidth;
			this.oq.Width = labelWidth;
			this.op.Left = labelWidth;
			this.op.Width = editorWidth;
			this.ou.Width = labelWidth + editorWidth;
			this.ot.Left = labelWidth;
			this.ot.Width = editorWidth;
			this.nk.Width = labelWidth;
			this.nl.Left = labelWidth;
			this.nl.Width = editorWidth;
			this.np.Width = labelWidth;
			this.no.Left = labelWidth;
			this.no.Width = editorWidth;
			// The editors set after this point are 8 wider (192 in the example).
			editorWidth += 8;
			this.nn.Width = labelWidth;
			this.nm.Left = labelWidth;
			this.nm.Width = editorWidth;
			this.ol.Width = labelWidth;
			this.ok.Left = labelWidth;
			this.ok.Width = editorWidth;
			this.nj.Width = labelWidth;
			this.ni.Left = labelWidth;
			this.ni.Width = editorWidth;
		}

		private void ServiceSubForm_FormShown(System.Object sender, System.EventArgs e) {
			if (this.WindowState == FormWindowState.Minimized) {
				return;
			}
			int panelWidth = this.nb.Width/3;
			this.nr.Width = panelWidth;
			this.ns.Width = panelWidth;
			this.nt.Width = panelWidth;
			int labelWidth = panelWidth/3;
			int editorWidth = panelWidth - labelWidth;
			editorWidth -= 16;
			this.nv.Width = labelWidth;
			this.nu.Left = labelWidth;
			this.nu.Width = editorWidth;
			this.nx.Width = labelWidth;
			this.nw.Left = labelWidth;
			this.nw.Width = editorWidth;
			this.pe.Width = labelWidth;
			this.pf.Left = labelWidth;
			this.pf.Width = editorWidth;
		}

		private void InitLines() {
			// On this pass the only work is to put the cursor in the service grid's add-row for
			// entry. Title and toolbar are not refreshed, and the flag is cleared so the next call
			// does refresh them.
			if (this.pm) {
				this.pm = false;
				this.ox.Rows.TemplateAddRow.Cells[global::A.W.A(36358)].Activate();
				this.ox.PerformAction(UltraGridAction.EnterEditMode);
				return;
			}
			this.oe.Tools[global::A.W.A(31633)].SharedProps.Caption = GARRATO.GarroNex.BLL.DBUtil.CurrentWorkingDateTime.ToString();
			if (this.pn) {
				this.pn = false;
			}
			this.oe.Tools[global::A.W.A(4855)].SharedProps.Visible = !this.qi.IsTemplate;
			switch (this.qi.WorkorderType) {
				default:
					break;
				case WorkorderTypes.Service:
					if (this.qi.WorkorderService.ServiceNumber != 0) {
						// When the order has a number, the title is the localized type name
						// followed by a separator and the number. A zero number means none has
						// been assigned yet, so only the type name is shown.
						this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36365)) + global::A.W.A(21020) + this.qi.WorkorderService.ServiceNumber.ToString();
						break;
					}
					this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36365));
					break;
				case WorkorderTypes.PreventiveMaintenance:
					if (this.qi.WorkorderPreventiveMaintenance.PreventiveMaintenanceNumber != 0) {
						this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36402)) + global::A.W.A(21020) + this.qi.WorkorderPreventiveMaintenance.PreventiveMaintenanceNumber.ToString();
						break;
					}
					this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36402));
					break;
				case WorkorderTypes.Quote:
					if (this.qi.WorkorderQuote.QuoteNumber != 0) {
						this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36467)) + global::A.W.A(21020) + this.qi.WorkorderQuote.QuoteNumber.ToString();
						break;
					}
					this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36467));
					break;
				case WorkorderTypes.ServiceTemplate:
					if (this.qi.WorkorderService.ServiceNumber != 0) {
						this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36500)) + global::A.W.A(21020) + this.qi.WorkorderService.ServiceNumber.ToString();
						break;
					}
					this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36500));
					break;
				case WorkorderTypes.PreventiveMaintenanceTemplate:
					if (this.qi.WorkorderPreventiveMaintenance.PreventiveMaintenanceNumber != 0) {
						this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36553)) + global::A.W.A(21020) + this.qi.WorkorderPreventiveMaintenance.PreventiveMaintenanceNumber.ToString();
						break;
					}
					this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36553));
					break;
				case WorkorderTypes.QuoteTemplate:
					if (this.qi.WorkorderQuote.QuoteNumber != 0) {
						this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36634)) + global::A.W.A(21020) + this.qi.WorkorderQuote.QuoteNumber.ToString();
						break;
					}
					this.Text = Util._ControlText.GetLocalizedText(global::A.W.A(36634));
					break;
			}
			this.oe.Tools[global::A.W.A(32043)].SharedProps.Visible = (this.qi.IsServiceWorkorder==true && AyaBizUtils.Lite==false);
			this.oe.Tools[global::A.W.A(32268)].SharedProps.Visible = (this.qi.IsServiceWorkorder == true || this.qi.IsServiceTemplateWorkorder == true);
			this.oo.GetUltraToolTip(this.nl).ToolTipText = this.nl.Text;
			this.oo.GetUltraToolTip(this.ni).ToolTipText = this.ni.Text;
			this.oo.GetUltraToolTip(this.nm).ToolTipText = this.nm.Text;
			this.oo.GetUltraToolTip(this.ok).ToolTipText = this.ok.Text;
			this.oo.GetUltraToolTip(this.op).ToolTipText = this.op.Text;
		}

	
        private void ServiceSubForm_Validating(System.Object sender, System.EventArgs e) {
            if (!this.pp) {
                this.InitLines();
            }
        }

		private void ClientInfo_Click(System.Object sender, System.EventArgs e) {
			if (this.qi.ClientID == System.Guid.Empty) {
				return;
			}
			ClientInfoForm clientForm = new ClientInfoForm();
			clientForm.ClientToEdit = GARRATO.GarroNex.BLL.Client.GetItem(this.qi.ClientID);
			clientForm.Visible = false;
			clientForm.ShowDialog();
		}

		#endregion

		/// <summary>
		/// Commits pending grid edits, then runs the chosen action. Returns true when the caller
		/// may proceed (close, continue) and false when the user cancelled, a grid edit failed or a
		/// delete failed. A concurrency error from the save closes the form and returns false; any
		/// other exception is rethrown.
		/// </summary>
		private bool RecordUpdate(RecordActionType actionType) {
			// Moving focus off the editors first makes any control still being edited push its
			// value into the bound object before the grids are committed.
			this.np.Focus();
			try {
                this.ny.UpdateData();
                this.pc.UpdateData();
                this.ox.UpdateData();
                this.pd.UpdateData();
			}
			catch {
				return false;
			}
			try {
				switch (actionType) {
					  default:
						break;
					case RecordActionType.DeleteAndExit:
						if (Util.PromptForDeleteWorkorder() != DialogResult.Yes) {
							return false;
						}
						try {
							// ApplyEdit comes before Delete so the object is out of edit mode when
							// it is marked deleted; Save then issues the delete.
							this.qi.ApplyEdit();
							this.qi.Delete();
							this.qi.Save();
							this.ph.Invoke(this, null);
						}
						catch(System.Exception deleteError) {
							Util.ReportSQLError(deleteError);
							return false;
						}
						// The flag is set before Close, which is why the close that follows does
						// not come back here asking to save.
						this.pk = true;
						this.Close();
						this.qj = true;
						return true;
					case RecordActionType.SaveAndExit:
						// IsSavable is false when the object is unchanged or has broken rules.
						// Only a dirty object with broken rules asks the user about discarding; an
						// unchanged one just closes.
						if (this.qi.IsSavable) {
							this.qi.ApplyEdit();
							this.qi.Save();
							this.ph.Invoke(this, null);
							this.pk = true;
							this.qj = true;
							this.Close();
							return true;
						}
						if (this.qi.IsDirty) {
							if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes) {
								this.pk = true;
								this.Close();
								return true;
							}
							return false;
						}
						this.pk = true;
						this.Close();
						return true;
					case RecordActionType.SaveOnly:
						if (this.qi.IsSavable) {
							this.qi.ApplyEdit();
							// Save returns a new object, so the field must be reassigned here. The
							// other branches close or leave the form and can ignore the returned
							// copy.
							this.qi = (GARRATO.GarroNex.BLL.Workorder)this.qi.Save();
							this.E();
							this.ph.Invoke(this, null);
							// Rows that are already locked are skipped, so a row is never unlocked
							// again. Editable rows whose flag cell is now true become disabled and
							// greyed.
							foreach (UltraGridRow serviceRow in this.ox.Rows) 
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
							// The column may not be in the layout, so its existence is checked
							// first. Only rows whose id cell is Guid.Empty are touched: if the
							// row's object is new or dirty the cell is activate-only, otherwise it
							// is disabled.
							if (this.pc.DisplayLayout.Bands[0].Columns.Exists(global::A.W.A(36256))) 
							{
								foreach (UltraGridRow partRow in this.pc.Rows)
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
							this.qj = true;
							return true;
						}
						// Nothing savable means nothing was changed or rules are broken. Either
						// way the caller still gets true and the form stays open.
						return true;
					case RecordActionType.PromptToSave:
						if (!this.qi.IsDirty) {
							return true;
						}
						DialogResult saveChoice = Util.PromptForSave();
						if (saveChoice == DialogResult.Cancel) {
							return false;
						}
						// Any answer other than Yes or Cancel means discard: the caller goes on
						// without saving.
						if (saveChoice != DialogResult.Yes) {
							return true;
						}
						if (this.qi.IsSavable) {
							this.qi.ApplyEdit();
							this.qi.Save();
							this.ph.Invoke(this, null);
							this.qj = true;
							return true;
						}
						// If the object cannot be saved but is clean, there is nothing to lose, so
						// the caller may proceed.
						if (!this.qi.IsDirty) {
							return true;
						}
						return Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes;
					case RecordActionType.SaveAndNew:
						break;
				}
			}
			catch (Exception ex) {
				// Save may wrap the real error, so one level of InnerException is unwrapped before
				// testing for a concurrency conflict.
				Exception cause = ex;
				if (ex.InnerException != null) {
					cause = ex.InnerException;
				}
				if (cause is AyConcurrencyException) {
					System.Windows.Forms.MessageBox.Show(cause.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
					this.pk = true;
					this.Close();
					return false;
				}
				throw;
			}
			return false;
		}

		private void LoadCategoryList() {
			Util.FillGZComboBoxWithNameIDList(global::A.W.A(36292), this.no, false, System.Guid.Empty, false);
		}

		private void LoadTaxCodeList() {
			Util.FillGZComboBoxWithNameIDList(global::A.W.A(9116), this.ot, false, System.Guid.Empty, true);
		}

		private void LoadLists() {
			Util.FillGZComboBoxWithNameIDList(global::A.W.A(36292), this.no, true, this.qi.WorkorderCategoryID, false);
			if (this.qi.IsTemplate == true) {
				Util.FillGZComboBoxWithNameIDList(global::A.W.A(9116), this.ot, true, this.qi.RegionID, true);
			}
			if (this.qi.WorkorderType != WorkorderTypes.Service) {
				return;
			}
			Util.FillGZComboBoxWithNameIDList(global::A.W.A(36327), this.nu, false, this.qi.WorkorderService.WorkorderStatusID, false);
		}

		private void SetReadOnlyState() {
			if (this.qi.ServiceCompleted || this.qi.Closed || this.qi.Rights == SecurityLevelTypes.ReadOnly) {
				this.SetReadOnly(true, true);
			}
			else {
				this.SetReadOnly(false, true);
			}
			this.oe.Tools[global::A.W.A(4855)].SharedProps.Visible = AyaBizUtils.Right(global::A.W.A(8474)) > 1;
		}

		private void SetReadOnly(bool readOnly, bool force) {
			// Unless forced, nothing is redone when the requested state matches the one last
			// applied.
			if (!force && this.pl == readOnly) {
				return;
			}
			this.oe.BeginUpdate();
			// Every tool is shown first, and each rule below then hides the ones it needs to.
			foreach (ToolBase tool in this.oe.Tools) {
				tool.SharedProps.Visible = true;
			}
			this.oe.Tools[global::A.W.A(5090)].SharedProps.Visible = false;
			bool canSave = true;
			if (this.qi.Rights < SecurityLevelTypes.ReadWrite) {
				canSave = false;
			}
			this.oe.Tools[global::A.W.A(4730)].SharedProps.Visible = canSave;
			this.oe.Tools[global::A.W.A(5012)].SharedProps.Visible = canSave;
			this.oe.Tools[global::A.W.A(31957)].SharedProps.Visible = AyaBizUtils.Right(global::A.W.A(36683)) > 1;
			if (readOnly) {
				this.oe.Tools[global::A.W.A(5090)].SharedProps.AllowMultipleInstances = false;
				// In read-only mode this tool is added to the first toolbar, with multiple
				// instances disabled.
				this.oe.Toolbars[0].Tools.AddTool(global::A.W.A(5090));
			}
			bool hideDelete = readOnly || this.qi.Closed || this.qi.Rights != SecurityLevelTypes.ReadWriteDelete;
			this.oe.Tools[global::A.W.A(5049)].SharedProps.Visible = !hideDelete;
			this.oe.EndUpdate();
			Util.SetAccess(readOnly, this, this.qi.Rights == SecurityLevelTypes.ReadWrite);
			// These two editors start read-only whatever the state. If the order is not closed,
			// write rights reopen the status combo, and the other editor opens only after service
			// is completed.
			this.ng.ReadOnly = true;
			this.nw.ReadOnly = true;
			if (!this.qi.Closed) {
				switch (this.qi.Rights) {
					default:
						break;
					case SecurityLevelTypes.ReadWrite:
						this.nu.ReadOnly = false;
						this.nw.ReadOnly = !this.qi.ServiceCompleted;
						break;
					case SecurityLevelTypes.ReadWriteDelete:
						this.nw.ReadOnly = !this.qi.ServiceCompleted;
						this.nu.ReadOnly = false;
						break;
				}
			}
			this.oj.Enabled = this.qi.IsCloseAllowed;
			this.oi.Enabled = this.qi.IsServiceCompletedEditable;
			this.pl = readOnly;
			this.oj.Visible = true;
			this.ov.Visible = false;
			if (this.qi.IsServiceWorkorder && this.qi.IsReopenAllowed) {
				this.oj.Visible = false;
				this.ov.Enabled = true;
				this.ov.Visible = true;
			}
			if (AyaBizUtils.Lite) {
				// The three grids are sized from the first row of ny, so ny must have at least one
				// row here.
				int gridHeight = this.ny.Rows[0].Height * 4;
				this.ny.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
				this.ny.DisplayLayout.Override.RowSelectors = DefaultableBoolean.False;
				this.ny.DisplayLayout.BorderStyle = UIElementBorderStyle.None;
				this.ny.DisplayLayout.Override.BorderStyleHeader = (UIElementBorderStyle)9;
				this.ny.DisplayLayout.Override.HeaderAppearance.TextHAlign = HAlign.Left;
				this.ny.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.Default;
				this.nc.Height = gridHeight;
				this.pc.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
				this.pc.DisplayLayout.Override.RowSelectors = DefaultableBoolean.False;
				this.pc.DisplayLayout.BorderStyle = UIElementBorderStyle.None;
				this.pc.DisplayLayout.Override.BorderStyleHeader = (UIElementBorderStyle)9;
				this.pc.DisplayLayout.Override.HeaderAppearance.TextHAlign = HAlign.Left;
				this.pc.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.Default;
				this.pc.Height = gridHeight;
				this.pd.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
				this.pd.DisplayLayout.Override.RowSelectors = DefaultableBoolean.False;
				this.pd.DisplayLayout.BorderStyle = UIElementBorderStyle.None;
				this.pd.DisplayLayout.Override.BorderStyleHeader = (UIElementBorderStyle)9;
				this.pd.DisplayLayout.Override.HeaderAppearance.TextHAlign = HAlign.Left;
				this.pd.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.Default;
				this.pd.Height = gridHeight;
			}
		}

	}
}
