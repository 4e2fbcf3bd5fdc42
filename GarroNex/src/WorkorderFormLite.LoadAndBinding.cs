using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using CSLA;
using Infragistics;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinToolbars;
using GARRATO.Profile;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
	public partial class WorkorderFormLite : Form
	{
		/// <summary>
		/// Custom accessors keep the handlers in the workorderUpdated delegate field. Combine and Remove with a
		/// null delegate are harmless, so adding the first handler or removing one that was never
		/// added does not throw.
		/// </summary>
		public event WorkorderUpdated WorkorderUpdated
		{
			add
			{
				this.workorderUpdated = (WorkorderUpdated)Delegate.Combine(this.workorderUpdated, value);
			}
			remove
			{
				this.workorderUpdated = (WorkorderUpdated)Delegate.Remove(this.workorderUpdated, value);
			}
		}
		/// <summary>
		/// specify tab to switch to at load
		/// </summary>
		public RootObjectTypes GoTo
		{
			set
			{
				rootObjectType = value;
			}
			get
			{
				return rootObjectType;
			}
		}

		/// <summary>
		/// Specifies a partiular workorder item to select when form loads 
		/// </summary>
		public System.Guid GoToWorkorderItemID
		{
			set
			{
				m_goToWorkorderItemID = value;
			}
			get
			{
				return m_goToWorkorderItemID;
			}
		}

		/// <summary>
		/// Specifies a particular subitem of the agreed workorder item to select when form loads
		/// </summary>
		/// <remarks></remarks>
		public System.Guid GoToWorkorderItemSubItemID
		{
			set
			{
				m_goToWorkorderItemSubItemID = value;
			}
			get
			{
				return m_goToWorkorderItemSubItemID;
			}
		}

		/// <summary>
		/// WorkorderToEdit is the workorder business object we are editing
		/// </summary>
		public Workorder WorkorderToEdit
		{
			set
			{
				workorder = value;
			}
			get
			{
				return workorder;
			}
		}

		public bool ChangesMade
		{
			get
			{
				return m_ChangesMade;
			}
		}

		private void WorkorderFormLite_Load(object sender, System.EventArgs e)
		{
			helpProvider.HelpNamespace = Util.BaseHelpUrl + global::A.W.A(35250);
			Cursor.Current = Cursors.WaitCursor;
			this.Visible = false;

			//***************************************
			//RIGHTS CHECK - IMPORTANT!
			//check here and exit if this person doesn't have sufficient rights with rights warning message
			if ((int)workorder.Rights < 2)
			{
				System.Windows.Forms.DialogResult r = MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText(global::A.W.A(7897)), Util._ControlText.GetLocalizedText(global::A.W.A(35291))));
				this.Close();
				return;
			}

			//physically insert a labor item into the first workorderitem if the workorder is open and it has none
			if (!workorder.Closed && workorder.WorkorderItems[0].Labors.Count == 0)
			{
				// The labor line is added with zero quantity and no start or stop dates. That
				// gives the lite form a row to edit without recording any time.
				GARRATO.GarroNex.BLL.WorkorderItemLabor woli = workorder.WorkorderItems[0].Labors.Add(workorder.WorkorderItems[0]);
				woli.UserID = GARRATO.GarroNex.BLL.User.LiteUserID;
				woli.ServiceRateQuantity = 0;
				woli.ServiceStartDate = null;
				woli.ServiceStopDate = null;
			}

			//now physically insert a scheduled user into first workorderitem if it does not have one and wo is open
			if (!workorder.Closed && workorder.WorkorderItems[0].ScheduledUsers.Count == 0)
			{
				GARRATO.GarroNex.BLL.WorkorderItemScheduledUser wisu = workorder.WorkorderItems[0].ScheduledUsers.Add(workorder.WorkorderItems[0]);
				wisu.UserID = GARRATO.GarroNex.BLL.User.LiteUserID;
			}

			// pi is taken here, after the default labor and scheduled user rows are inserted, so
			// it reflects those rows.
			typeAndId = workorder.BankableResolved();

			containerEditor = new Infragistics.Win.ControlContainerEditor();
			containerEditor.EditingControl = dateTimePicker1;

			// workorderItem tracks the work order item currently selected. It starts on the first item, or
			// null when there are none.
			if (workorder.WorkorderItems.Count > 0)
				workorderItem = workorder.WorkorderItems[0];
			else
				workorderItem = null;

			// Lookup lists must be loaded before the customization and binding steps below, which
			// use them for the editors.
			LoadLookupLists();

			int tabindex = 0;
			Util.LoadFormCustomization(global::A.W.A(35332), this, ultraToolbarsManager1, false, ref tabindex);

			//plugin menu item
			Util.PluginInsertMenu(ultraToolbarsManager1, new Util.PluginMenuOptionData(true, workorder.RootObjectType, workorder, null));
			Util.ShowAllInsertMenu(ultraToolbarsManager1, new GARRATO.GarroNex.BLL.TypeAndID(GARRATO.GarroNex.BLL.RootObjectTypes.Client, workorder.ClientID), this);
			Util.LocalizeHelperInsertMenu(ultraToolbarsManager1, this);

			//translate language if needed
			Util.Localize(this);
			// The toolbar with that one key docks in column 0. Every other toolbar goes to column
			// 1 on the same row, so that toolbar always sits first.
			foreach (Infragistics.Win.UltraWinToolbars.UltraToolbar mToolbar in this.ultraToolbarsManager1.Toolbars)
			{
				if (mToolbar.Key == global::A.W.A(31590))
				{
					mToolbar.DockedColumn = 0;
					mToolbar.DockedRow = 0;
					continue;
				}

				mToolbar.DockedColumn = 1;
				mToolbar.DockedRow = 0;
			}

			LoadLists();
			BindData();
			_GridInit();

			Cursor.Current = Cursors.Default;

			// The form stays hidden until binding and layout are done, then becomes visible.
			// SetGridHeight and the row selection run after it is shown.
			HideDetailToolbars();
			SetReadOnlyState();
			this.Visible = true;
			SetGridHeight();
			//select first row in workorderitems grid
			SelectDefaultWorkorderItemSubitem();

			// Passing null sender and args is fine because the resize handler reads neither. It
			// applies the fixed panel heights once at load.
			WorkorderFormLite_Resize(null, null);

			//show client pop-up notes
			string clientnotes;
			// Pop-up notes are fetched only when a client is set, and shown only when the text is
			// not empty.
			if (workorder.ClientID != Guid.Empty)
			{
				clientnotes = GARRATO.GarroNex.BLL.ClientPopUpNotesFetcher.GetNotes(workorder.ClientID);
				if (clientnotes != "")
				{
					System.Windows.Forms.DialogResult r = MessageBox.Show(clientnotes, Util._ControlText.GetLocalizedText(global::A.W.A(8173)), MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
			}

			new global::A.S(this).A(global::A.S.R.B);

			// Subscriptions depend on which main-window views exist. The schedule view is only
			// told about service work orders.
			if (Util._MainForm != null && Util._MainForm.frmMainGrid != null)
				this.WorkorderUpdated += Util._MainForm.frmMainGrid.w_WorkorderUpdated;

			if (workorder.IsServiceWorkorder && Util._MainForm != null && Util._MainForm.frmMainSchedule != null)
				this.WorkorderUpdated += Util._MainForm.frmMainSchedule.w_WorkorderUpdated;

			// OnApplicationIdle runs on every idle tick while the form is open. Closing removes it so the closed
			// form no longer receives the event.
			System.Windows.Forms.Application.Idle += new EventHandler(OnApplicationIdle);
		}

		private void WorkorderFormLite_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// When m_closingWithoutPrompt is false, the save prompt decides the outcome. A false result cancels the
			// close and skips saving layouts and customization.
			if (!m_closingWithoutPrompt && !this.RecordUpdate(RecordActionType.PromptToSave))
			{
				e.Cancel = true;
				return;
			}
			// A new EventHandler(OnApplicationIdle) removes the handler added at load, because delegate equality
			// compares the target and the method.
			System.Windows.Forms.Application.Idle -= new EventHandler(OnApplicationIdle);

			HideDetailToolbars();
			this.SaveGridLayouts();
			Util.SaveFormCustomization(global::A.W.A(35332), this, ultraToolbarsManager1, false);
		}

		private void SaveGridLayouts()
		{
			Util.SaveGridLayout(global::A.W.A(35367), "", "", dataGrid);
			// The sub-grids are saved only when their flags are set. The first grid is always
			// saved.
			if (m_laborLayoutCompleted)
				Util.SaveGridLayout(global::A.W.A(35404), "", "", ultraGrid7);
			if (m_partsLayoutCompleted)
				Util.SaveGridLayout(global::A.W.A(35441), "", "", dataGrid1);
			if (m_scheduledUsersLayoutCompleted)
				Util.SaveGridLayout(global::A.W.A(35478), "", "", dataGrid2);
		}

		#region "ResolveToolbarImage"
		/// <summary>
		/// Return an image of the appropriate size if
		/// only the name of the image is provided
		/// </summary>
		/// <param name="imageName"></param>
		/// <param name="Size"></param>
		/// <returns></returns>
		/// <remarks></remarks>
		private Image ResolveToolbarImage(string imageName, int Size, bool incomplete)
		{
			Image toolImage = null;
			// A null name, an unmatched name or a size other than 16, 24 or 32 leaves toolImage
			// null. Util.ImageIncomplete is still called with that null when incomplete is true.
			if (imageName != null)
			{
				if (imageName == global::A.W.A(35533))
				{
					switch (Size)
					{
						case 16:
							toolImage = global::A.B.Labor16;
							break;
						case 24:
							toolImage = global::A.B.Labor24;
							break;
						case 32:
							toolImage = global::A.B.Labor32;
							break;
					}
				}
				else if (imageName == global::A.W.A(35562))
				{
					switch (Size)
					{
						case 16:
							toolImage = global::A.B.Unit16;
							break;
						case 24:
							toolImage = global::A.B.Unit24;
							break;
						case 32:
							toolImage = global::A.B.Unit32;
							break;
					}
				}
				else if (imageName == global::A.W.A(35571))
				{
					switch (Size)
					{
						case 16:
							toolImage = global::A.B.Part16;
							break;
						case 24:
							toolImage = global::A.B.Part24;
							break;
						case 32:
							toolImage = global::A.B.Part32;
							break;
					}
				}
				else if (imageName == global::A.W.A(35580))
				{
					switch (Size)
					{
						case 16:
							toolImage = global::A.B.Travel16;
							break;
						case 24:
							toolImage = global::A.B.Travel24;
							break;
						case 32:
							toolImage = global::A.B.Travel32;
							break;
					}
				}
				else if (imageName == global::A.W.A(35611))
				{
					switch (Size)
					{
						case 16:
							toolImage = global::A.B.ScheduledUser16;
							break;
						case 24:
							toolImage = global::A.B.ScheduledUser24;
							break;
						case 32:
							toolImage = global::A.B.ScheduledUser32;
							break;
					}
				}
				else if (imageName == global::A.W.A(35648))
				{
					switch (Size)
					{
						case 16:
							toolImage = global::A.B.Task16;
							break;
						case 24:
							toolImage = global::A.B.Task24;
							break;
						case 32:
							toolImage = global::A.B.Task32;
							break;
					}
				}
				else if (imageName == global::A.W.A(35675))
				{
					switch (Size)
					{
						case 16:
							toolImage = global::A.B.MiscExpense16;
							break;
						case 24:
							toolImage = global::A.B.MiscExpense24;
							break;
						case 32:
							toolImage = global::A.B.MiscExpense32;
							break;
					}
				}
				else if (imageName == global::A.W.A(35710))
				{
					switch (Size)
					{
						case 16:
							toolImage = global::A.B.Loan16;
							break;
						case 24:
							toolImage = global::A.B.Loan24;
							break;
						case 32:
							toolImage = global::A.B.Loan32;
							break;
					}
				}
				else if (imageName == global::A.W.A(35745))
				{
					switch (Size)
					{
						case 16:
							toolImage = global::A.B.OutsideService16;
							break;
						case 24:
							toolImage = global::A.B.OutsideService24;
							break;
						case 32:
							toolImage = global::A.B.OutsideService32;
							break;
					}
				}
				else if (imageName == global::A.W.A(35778))
				{
					switch (Size)
					{
						case 16:
							toolImage = global::A.B.CustomFields16;
							break;
						case 24:
							toolImage = global::A.B.CustomFields24;
							break;
						case 32:
							toolImage = global::A.B.CustomFields32;
							break;
					}
				}
			}
			if (incomplete)
				return Util.ImageIncomplete(toolImage);
			else
				return toolImage;
		}
		#endregion

		#region "ShowPanel"
		// Loads the appropriate panel and ensures it is correctly selected
		private void ShowPanel(ref System.Windows.Forms.Panel newPanel)
		{
			// Showing the panel that is already current does nothing, so its toolbar is not
			// hidden.
			if (pnlCurrentPanel != null && (object)pnlCurrentPanel == (object)newPanel)
				return;

			// tbChecklistToolbarTarget holds the key of a toolbar shown with the current panel. It is hidden and cleared
			// before switching, so only one panel toolbar is ever visible.
			if (tbChecklistToolbarTarget != "")
			{
				ultraToolbarsManager1.Toolbars[tbChecklistToolbarTarget].Visible = false;
				tbChecklistToolbarTarget = "";
			}

			if (pnlCurrentPanel != null)
				pnlCurrentPanel.Visible = false;

			newPanel.Dock = DockStyle.Fill;
			newPanel.Visible = true;

			pnlCurrentPanel = newPanel;
		}
		#endregion

		#region "BindData"
		private void BindData()
		{
			// m_updating is true while binding runs, to mark changes made by loading fields rather than by
			// the user. The broken-rules call at the end happens while it is still true.
			m_updating = true;

			workorder.GetBrokenRulesCollection().ListChanged += new ListChangedEventHandler(BrokenRules_ListChanged);

			SetNameAndAddress();

			Util.BindField(textEditor3, global::A.W.A(3803), workorder, global::A.W.A(35809));
			Util.BindField(textEditor4, global::A.W.A(3803), workorder, global::A.W.A(35824));
			Util.BindField(textEditor6, global::A.W.A(3803), workorder, global::A.W.A(35871));
			Util.BindField(textEditor2, global::A.W.A(3803), workorder, global::A.W.A(35918));
			Util.BindField(comboEditor1, global::A.W.A(3974), workorder, global::A.W.A(35957));
			Util.BindField(checkEditor1, global::A.W.A(4041), workorder, global::A.W.A(35996));

			checkEditor2.Checked = workorder.ServiceCompleted;

			checkEditor3.Checked = workorder.Closed;

			//max lengths
			textEditor3.MaxLength = 255;
			textEditor2.MaxLength = 255;
			textEditor4.MaxLength = 255;
			textEditor6.MaxLength = 255;
			textEditor7.MaxLength = 255;

			// The template fields are bound only for templates, matching SetNameAndAddress, which
			// writes to a different label for templates.
			if (workorder.IsTemplate)
			{
				Util.BindField(textEditor7, global::A.W.A(3803), workorder, global::A.W.A(36009));
				Util.BindField(comboEditor3, global::A.W.A(3974), workorder, global::A.W.A(8786));
			}

			switch (workorder.WorkorderType)
			{
				case GARRATO.GarroNex.BLL.WorkorderTypes.Service:
					// The report tool is shown only with that right at level 2 or higher, and the
					// report list is filled only in that case.
					if (AyaBizUtils.Right(global::A.W.A(8012)) >= 2)
					{
						ultraToolbarsManager1.Tools[global::A.W.A(4691)].SharedProps.Visible = true;
						Util.ReportFillList(ultraToolbarsManager1.Tools[global::A.W.A(5176)], GARRATO.GarroNex.BLL.WorkorderServiceList.ReportKey, GARRATO.GarroNex.BLL.WorkorderServiceDetailedReportData.ReportKey);
					}
					else
						ultraToolbarsManager1.Tools[global::A.W.A(4691)].SharedProps.Visible = false;

					panel2.Visible = true;
					this.Icon = global::A.B.ServiceWorkorder16icon;

					Util.BindField(dateTimePicker2, global::A.W.A(3974), workorder.WorkorderService, global::A.W.A(36048));
					Util.BindField(textEditor5, global::A.W.A(3803), workorder.WorkorderService, global::A.W.A(36071));
					Util.BindField(comboEditor2, global::A.W.A(3974), workorder.WorkorderService, global::A.W.A(36098));

					break;
			}

			// MaxBandDepth of 1 keeps the grids to a single band, so child collections do not show
			// up as nested rows.
			dataGrid.DisplayLayout.MaxBandDepth = 1;
			ultraGrid7.DisplayLayout.MaxBandDepth = 1;

			//bind and populate the workorderitems grid with data
			Util.BindField(dataGrid, global::A.W.A(11671), workorder, global::A.W.A(36133));

			Util.BindField(checkBox1, global::A.W.A(4041), workorder, global::A.W.A(4056));

			// One manual call shows the initial broken-rule state, because ListChanged fires only
			// on later changes.
			BrokenRules_ListChanged(null, null);

			m_updating = false;
		}
		#endregion

		private void BrokenRules_ListChanged(object sender, ListChangedEventArgs e)
		{
			Util.BrokenRuleFeedback(this, workorder, errorProvider);
		}

		private void SetNameAndAddress()
		{
			if (workorder.IsTemplate)
			{
				label10.Text = workorder.NameAndAddress;
				return;
			}
			textEditor1.Text = workorder.NameAndAddress;
		}

		#region "LoadLookupLists"
		private void LoadLookupLists()
		{
			priorityList = PriorityPickList.GetList();

			unitList = UnitPickList.GetListByClient(workorder.ClientID);

			// Templates offer all active rates. Other work orders use GetList(true).
			if (workorder.IsTemplate)
				rateList = RatePickList.GetListAllActiveRates();
			else
				rateList = RatePickList.GetList(true);

			LoadPartListLite();

			scheduleableUserList = UserListScheduleable.GetList();
			userList = UserPickList.GetList(false);
			// Passing the codes already selected keeps them in the list, so existing values still
			// display.
			taxCodeList = GARRATO.GarroNex.BLL.TaxCodeList.GetList(workorder.ListOfTaxCodesSelected());
			vendorList = VendorPickList.GetList();

			taskList = TaskPickList.GetList();

			loanItemList = LoanItemPickList.GetList(true);

			warehouseList = PartWarehousePickList.GetActiveOnlyListWithExceptions(workorder.ListOfPartWarehousesSelected());

			workorderItemTypeList = WorkorderItemTypePickList.GetList();

		}
		#endregion

		#region "WorkorderFormLite_Resize"
		private void WorkorderFormLite_Resize(System.Object sender, System.EventArgs e)
		{
			if (this.WindowState == FormWindowState.Minimized)
				return;
			panel1.Height = 106;
			panel2.Height = 66;

			SetGridHeight();
		}
		#endregion

		#region "SetGridHeight"
		private void SetGridHeight()
		{

		}
		#endregion

		private void SelectWorkorderItem(string workorderItemID)
		{
			// Rebinding the three sub-grids to the chosen item keeps them in step with workorderItem.
			workorderItem = workorder.WorkorderItems[workorderItemID];

			Util.BindField(ultraGrid7, global::A.W.A(11671), workorderItem, global::A.W.A(36162));
			Util.BindField(dataGrid1, global::A.W.A(11671), workorderItem, global::A.W.A(36175));
			Util.BindField(dataGrid2, global::A.W.A(11671), workorderItem, global::A.W.A(36186));

			FillGridDock();
		}

		/// <summary>
		/// Select the row that corresponds to the provided WorkorderItemID
		/// </summary>
		private void SelectDefaultWorkorderItemSubitem()
		{
			// For a work order target only the first item row is activated. This assumes the grid
			// has at least one row.
			if (rootObjectType == RootObjectTypes.Workorder)
			{
				dataGrid.Rows[0].Activate();
				return;
			}

			//activate the appropriate row and set the subitem grid appropriately
			bool found = false;
			if (m_goToWorkorderItemID != System.Guid.Empty)
			{
				//find the appropriate row and click it
				foreach (UltraGridRow gridRow in dataGrid.Rows)
				{
					if ((System.Guid)(gridRow.Cells[global::A.W.A(9769)].Value) == m_goToWorkorderItemID)
					{
						gridRow.Activate();
						found = true;
						break;
					}
				}
			}
			// When no matching item ID is found, the first row is activated, so an item is always
			// selected.
			if (found == false)
				dataGrid.Rows[0].Activate();

			//if no subitem is required then we're all set with workorder item setup
			//so exit
			if (rootObjectType != RootObjectTypes.WorkorderItemLabor)
				return;

			ShowPanel(ref panel11);
			dataGrid1.Focus();

			found = false;
			//Then select a subitem within the agreed item
			if (m_goToWorkorderItemSubItemID != System.Guid.Empty)
			{
				foreach (UltraGridRow gridRow in dataGrid1.Rows)
				{
					if ((System.Guid)(gridRow.Cells[global::A.W.A(9769)].Value) == m_goToWorkorderItemSubItemID)
					{
						gridRow.Activate();
						found = true;
						break;
					}
				}
			}
			// The Count check lets an item with no labor rows open without an error.
			if (found == false && dataGrid1.Rows.Count > 0)
				dataGrid1.Rows[0].Activate();
		}
	}
}
