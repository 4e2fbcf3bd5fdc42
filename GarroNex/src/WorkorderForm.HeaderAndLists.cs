/*
 * Binds one workorder item and its outside-service record to the form's grids and combos, and
 * moves the form to a chosen page and row on open. It fills the header's pick lists, and lets
 * header buttons open project, client, category and status editors, then refreshes the combos they
 * affect. It also splits the header, service and quote panels into even thirds on resize. Callers
 * set WorkorderToEdit and the three GoTo properties; BindWorkorderItem and GoToStartLocation then
 * read workorder, currentWorkorderItem and the m_goTo fields.
 */
using System;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using CSLA;
using Infragistics.Win.UltraWinGrid;


namespace GarroNex
{
	public partial class WorkorderForm: System.Windows.Forms.Form
	{

        /// <summary>
        /// Makes the item with the given ID the current one, and points every grid, combo and
        /// outside-service control at it. It then refills the lists that depend on that item, and
        /// ends by setting ccm.
        /// </summary>
        private void BindWorkorderItem(string workorderItemId)
        {
            // The indexer finds the item by the ID string. Everything below binds to currentWorkorderItem or to its
            // OutsideService, so currentWorkorderItem must be set first.
            currentWorkorderItem = workorder.WorkorderItems[workorderItemId];
            // Each of these eight grid bindings passes the same second argument and differs only
            // in the grid and the last argument. The item itself is the source for all eight.
            Util.BindField(gridLabor, global::A.W.A(11671), currentWorkorderItem, global::A.W.A(36162));
			Util.BindField(gridTravel, global::A.W.A(11671), currentWorkorderItem, global::A.W.A(181386));
			Util.BindField(gridParts, global::A.W.A(11671), currentWorkorderItem, global::A.W.A(36175));
			Util.BindField(gridPartRequests, global::A.W.A(11671), currentWorkorderItem, global::A.W.A(181401));
			Util.BindField(gridScheduledUsers, global::A.W.A(11671), currentWorkorderItem, global::A.W.A(36186));
			Util.BindField(ultraGrid1, global::A.W.A(11671), currentWorkorderItem, global::A.W.A(181426));
			Util.BindField(tasksugrid, global::A.W.A(11671), currentWorkorderItem, global::A.W.A(137991));
			Util.BindField(gridLoans, global::A.W.A(11671), currentWorkorderItem, global::A.W.A(181443));
			// The unit combo's list is filled before cmbUnit is bound, while the service-type list
			// is filled after cmbUnitServiceType is bound. Keep this order when moving these
			// calls.
			FillUnitCombo();

			Util.BindField(cmbUnit, global::A.W.A(3974), currentWorkorderItem, global::A.W.A(13436));
			Util.BindField(cmbUnitServiceType, global::A.W.A(3974), currentWorkorderItem, global::A.W.A(36762));
			FillUnitServiceTypeCombo();

			// The twelve bindings from here use currentWorkorderItem.OutsideService as the source,
			// not the item itself. bzg, bzi and bzf pass a different second argument from the
			// other nine.
			Util.BindField(cmbVendorSentTo, global::A.W.A(3974), currentWorkorderItem.OutsideService, global::A.W.A(181454));
			Util.BindField(cmbVendorSentVia, global::A.W.A(3974), currentWorkorderItem.OutsideService, global::A.W.A(181483));
			Util.BindField(bzg, global::A.W.A(3803), currentWorkorderItem.OutsideService, global::A.W.A(181514));
			Util.BindField(bzi, global::A.W.A(3803), currentWorkorderItem.OutsideService, global::A.W.A(181533));
			Util.BindField(bzf, global::A.W.A(3803), currentWorkorderItem.OutsideService, global::A.W.A(8544));
			Util.BindField(bzk, global::A.W.A(3974), currentWorkorderItem.OutsideService, global::A.W.A(181562));
			Util.BindField(bzm, global::A.W.A(3974), currentWorkorderItem.OutsideService, global::A.W.A(181583));
			Util.BindField(bzq, global::A.W.A(3974), currentWorkorderItem.OutsideService, global::A.W.A(181606));
			Util.BindField(bzo, global::A.W.A(3974), currentWorkorderItem.OutsideService, global::A.W.A(181631));
			Util.BindField(bzx, global::A.W.A(3974), currentWorkorderItem.OutsideService, global::A.W.A(181658));
			Util.BindField(bzz, global::A.W.A(3974), currentWorkorderItem.OutsideService, global::A.W.A(181675));
			Util.BindField(cab, global::A.W.A(3974), currentWorkorderItem.OutsideService, global::A.W.A(181690));
			// The vendor lists are filled only after both vendor combos have been bound to the
			// outside-service record.
			FillOutsideServiceVendorLists();
			PrepareCustomFieldsGrid();
			ShowHidePartRequestGrid();
			SetPanelButtonImages();
			// ccm is set only as the last step, after every binding and list fill above has run.
			ccm = true;
        }


        /// <summary>
        /// Returns at once when m_goTo is WorkorderPreventiveMaintenance. Otherwise it activates an
        /// item row in gridItems, then shows the page for m_goTo and activates a row inside it.
        /// </summary>
        private void GoToStartLocation()
        {
		    if (m_goTo == GARRATO.GarroNex.BLL.RootObjectTypes.WorkorderPreventiveMaintenance)
		    	return;

		    bool found = false;
		    // When the item ID is not found, or none was given, the first item row is activated.
		    // If gridItems has no rows this throws.
		    if (m_goToWorkorderItemID != System.Guid.Empty)
		    {
		      // The cell value is unboxed to Guid, so every row's ID cell must hold a Guid for
		      // this compare to run.
		      foreach (UltraGridRow row in gridItems.Rows)
		      {
		        if ((System.Guid)row.Cells[global::A.W.A(9769)].Value == m_goToWorkorderItemID)
		        {
		          row.Activate();
		          found = true;
		          break;
		        }
		      }
		    }
		    // found is still false when the ID was empty or matched no row. In both cases row 0
		    // becomes the active item.
		    if (!found)
		      gridItems.Rows[0].Activate();

		    // Each sub-item case does the same thing with its own grid: show the page, focus the
		    // grid, activate the row whose ID is m_goToWorkorderItemSubItemID, and otherwise the first row. An empty grid
		    // is left with no active row.
		    switch (m_goTo)
		    {
		      case RootObjectTypes.WorkorderItemLabor:
		        SetPanelVisible(panelLabor);
		        gridLabor.Focus();
		        // found is reset here because it may still be true from the gridItems search.
		        // Without the reset, a hit there would skip both the sub-item search result check
		        // and the first-row fallback.
		        found = false;
		        if (m_goToWorkorderItemSubItemID != System.Guid.Empty)
		        {
		          foreach (UltraGridRow row in gridLabor.Rows)
		          {
		            if ((System.Guid)row.Cells[global::A.W.A(9769)].Value == m_goToWorkorderItemSubItemID)
		            {
		              row.Activate();
		              found = true;
		              break;
		            }
		          }
		        }
		        if (found) break;
		        // Example: with an empty sub-item ID and three labor rows, the loop is skipped,
		        // found stays false, and row 0 is activated. With no rows, nothing is activated.
		        if (gridLabor.Rows.Count <= 0) break;
		        gridLabor.Rows[0].Activate();
		        break;

		      // A plain WorkorderItem target opens the scheduled users page rather than a page
		      // named after the item.
		      case RootObjectTypes.WorkorderItem:
		        SetPanelVisible(panelScheduledUsers);
		        gridScheduledUsers.Focus();
		        found = false;
		        if (m_goToWorkorderItemSubItemID != System.Guid.Empty)
		        {
		          foreach (UltraGridRow row in gridScheduledUsers.Rows)
		          {
		            if ((System.Guid)row.Cells[global::A.W.A(9769)].Value == m_goToWorkorderItemSubItemID)
		            {
		              row.Activate();
		              found = true;
		              break;
		            }
		          }
		        }
		        if (found) break;
		        if (gridScheduledUsers.Rows.Count <= 0) break;
		        gridScheduledUsers.Rows[0].Activate();
		        break;

		      case RootObjectTypes.WorkorderItemLoan:
			    SetPanelVisible(panelLoans);
			    gridLoans.Focus();
			    found = false;
		        if (m_goToWorkorderItemSubItemID != System.Guid.Empty)
		        {
		          foreach (UltraGridRow row in gridLoans.Rows)
		          {
		            if ((System.Guid)row.Cells[global::A.W.A(9769)].Value == m_goToWorkorderItemSubItemID)
		            {
		              row.Activate();
		              found = true;
		              break;
		            }
		          }
		        }
		        if (found) break;
		        if (gridLoans.Rows.Count <= 0) break;
		        gridLoans.Rows[0].Activate();
		        break;

		      case RootObjectTypes.WorkorderItemPart:
		        // The part list drop-down is refreshed before the parts page is shown and
		        // searched.
		        RefreshPartListDropDown();
		        SetPanelVisible(panelParts);
		        gridParts.Focus();
		        found = false;
		        if (m_goToWorkorderItemSubItemID != System.Guid.Empty)
		        {
		          foreach (UltraGridRow row in gridParts.Rows)
		          {
		            if ((System.Guid)row.Cells[global::A.W.A(9769)].Value == m_goToWorkorderItemSubItemID)
		            {
		              row.Activate();
		              found = true;
		              break;
		            }
		          }
		        }
		        if (found) break;
		        if (gridParts.Rows.Count <= 0) break;
		        gridParts.Rows[0].Activate();
		        break;

		      // Misc expenses live in ultraGrid1 on panelExpenses; the search and fallback are the
		      // same as for labor.
		      case RootObjectTypes.WorkorderItemMiscExpense:
		        SetPanelVisible(panelExpenses);
		        ultraGrid1.Focus();
		        found = false;
		        if (m_goToWorkorderItemSubItemID != System.Guid.Empty)
		        {
		          foreach (UltraGridRow row in ultraGrid1.Rows)
		          {
		            if ((System.Guid)row.Cells[global::A.W.A(9769)].Value == m_goToWorkorderItemSubItemID)
		            {
		              row.Activate();
		              found = true;
		              break;
		            }
		          }
		        }
		        if (found) break;
		        if (ultraGrid1.Rows.Count <= 0) break;
		        ultraGrid1.Rows[0].Activate();
		        break;

		      // For a Workorder target, only the unit page is shown and cmbUnit focused; no
		      // sub-row is searched.
		      case RootObjectTypes.Workorder:
		        SetPanelVisible(panelUnit);
		        cmbUnit.Focus();
		        break;

		      // Task opens the outside service page with no focus change or row search. Any m_goTo
		      // value without a case leaves the page as it was after the item row was activated.
		      case RootObjectTypes.Task:
		        SetPanelVisible(panelOutsideService);
		        break;
		    }
        }
        
        
		/// <summary>
		/// Set or get where the form will start on open
		/// </summary>
		public RootObjectTypes GoTo
		{
			get
			{
				return m_goTo;
			}
			set
			{
				m_goTo = value;
			}
		}
		/// <summary>
		/// Set or get the workorder item to go to on open
		/// </summary>
		public System.Guid GoToWorkorderItemID
		{
			get
			{
				return m_goToWorkorderItemID;
			}
			set
			{
				m_goToWorkorderItemID = value;
			}
		}
		/// <summary>
		/// Set or get the workorder item subitem to go to on open
		/// </summary>
		public System.Guid GoToWorkorderItemSubItemID
		{
			get
			{
				return m_goToWorkorderItemSubItemID;
			}
			set
			{
				m_goToWorkorderItemSubItemID = value;
			}
		}
		/// <summary>
		/// A workorder to edit
		/// </summary>
		public GARRATO.GarroNex.BLL.Workorder WorkorderToEdit
		{
			get
			{
				return workorder;
			}
			// Set this before any method here that reads workorder runs, such as
			// FillListsForWorkorder or BindWorkorderItem, since they dereference it directly.
			set
			{
				workorder = value;
			}
		}
		/// <summary>
		/// Read-only. It exposes m_ChangesMade, which the code here reads but never assigns.
		/// </summary>
		public bool ChangesMade
		{
			get
			{
				return m_ChangesMade;
			}
		}

        /// <summary>
        /// Each of the five single-list fills reloads one combo through the same helper, passing
        /// false and Guid.Empty. FillListsForWorkorder passes true and the workorder's current ID
        /// instead.
        /// </summary>
        private void FillCategoryList()
        {
            Util.FillGZComboBoxWithNameIDList(global::A.W.A(36292), cmbCategory, false, System.Guid.Empty, false);
        }

        /// <summary>
        /// PM status and service status are filled from the same first argument, so both combos
        /// offer the same list.
        /// </summary>
        private void FillPMStatusList()
        {
            Util.FillGZComboBoxWithNameIDList(global::A.W.A(36327), cmbPMStatus, false, System.Guid.Empty, false);
        }

        private void FillProjectList()
        {
            Util.FillGZComboBoxWithNameIDList(global::A.W.A(117285), cmbProject, false, System.Guid.Empty, true);
        }

        private void FillRegionList()
        {
            Util.FillGZComboBoxWithNameIDList(global::A.W.A(9116), cmbRegion, false, System.Guid.Empty, true);
        }

        private void FillServiceStatusList()
        {
            Util.FillGZComboBoxWithNameIDList(global::A.W.A(36327), cmbServiceStatus, false, System.Guid.Empty, false);
        }

        /// <summary>
        /// Rebuilds cmbPreparedBy from userpickcache. It skips Client and HeadOffice users and
        /// inactive users. An inactive user is kept when it is the quote's current preparer.
        /// Example: an inactive user whose ID equals PreparedByID is added, while any other
        /// inactive user is skipped. Because of the short-circuit &amp;&amp;,
        /// workorder.WorkorderQuote is read only for inactive users.
        /// </summary>
        private void FillPreparedByList()
        {
          // Clearing first replaces the single preparer entry that FillListsForWorkorder may have
          // added.
          cmbPreparedBy.Items.Clear();

          // The adds are wrapped in ComboBeginUpdate and ComboEndUpdate, so the pair must stay
          // balanced around the loop.
          Util.ComboBeginUpdate(cmbPreparedBy);
          foreach (UserPickList.UserPickListInfo item in userpickcache)
          {
            if (item.Type == UserTypes.Client ||
              item.Type == UserTypes.HeadOffice ||
              item.Type == UserTypes.Client ||
              (item.Active == false && item.ID!=workorder.WorkorderQuote.PreparedByID))
              continue;
            Infragistics.Win.ValueListItem nli = cmbPreparedBy.Items.Add(item.ID, item.Name);
          }
          Util.ComboEndUpdate(cmbPreparedBy);
        }

        /// <summary>
        /// Fills the combos for the loaded workorder, passing each one its current ID where it has
        /// one. The status, unit, day and quote lists that get filled depend on WorkorderType.
        /// </summary>
        private void FillListsForWorkorder()
        {
          Util.FillGZComboBoxWithNameIDList(global::A.W.A(36292), cmbCategory, true, workorder.WorkorderCategoryID, false);
          Util.FillGZComboBoxWithNameIDList(global::A.W.A(117285), cmbProject, true, workorder.ProjectID, true);
          // The region combo is filled here only for templates.
          if (workorder.IsTemplate)
            Util.FillGZComboBoxWithNameIDList(global::A.W.A(9116), cmbRegion, true, workorder.RegionID, true);
          switch (workorder.WorkorderType)
          {
            // Service and template-service workorders read their status from
            // workorder.WorkorderService.
            case WorkorderTypes.Service:
            case WorkorderTypes.TemplateService:
              Util.FillGZComboBoxWithNameIDList(global::A.W.A(36327), cmbServiceStatus, true, workorder.WorkorderService.WorkorderStatusID, false);
              break;

            // Preventive maintenance fills cmbPMStatus from
            // workorder.WorkorderPreventiveMaintenance. cbb gets four units starting at days, and
            // cbe gets five starting at hours. cmbDayOfWeek gets the seven weekdays plus
            // AnyDayOfWeek. Values are AyaUnitsOfTime and AyaDayOfWeek members, and the display
            // texts are localized.
            case WorkorderTypes.PreventiveMaintenance:
            case WorkorderTypes.TemplatePreventiveMaintenance:
              Util.FillGZComboBoxWithNameIDList(global::A.W.A(36327), cmbPMStatus, true, workorder.WorkorderPreventiveMaintenance.WorkorderStatusID, false);
              Infragistics.Win.ValueListItem iDays = cbb.Items.Add(AyaUnitsOfTime.Days, Util._ControlText.GetLocalizedText(global::A.W.A(92798)));
              Infragistics.Win.ValueListItem iWeeks = cbb.Items.Add(AyaUnitsOfTime.Weeks, Util._ControlText.GetLocalizedText(global::A.W.A(92845)));
              cbb.Items.Add(AyaUnitsOfTime.Months, Util._ControlText.GetLocalizedText(global::A.W.A(92890)));
              Infragistics.Win.ValueListItem iYears = cbb.Items.Add(AyaUnitsOfTime.Years, Util._ControlText.GetLocalizedText(global::A.W.A(92939)));
              Infragistics.Win.ValueListItem iHours = cbe.Items.Add(AyaUnitsOfTime.Hours, Util._ControlText.GetLocalizedText(global::A.W.A(92747)));
              cbe.Items.Add(AyaUnitsOfTime.Days, Util._ControlText.GetLocalizedText(global::A.W.A(92798)));
              cbe.Items.Add(AyaUnitsOfTime.Weeks, Util._ControlText.GetLocalizedText(global::A.W.A(92845)));
              Infragistics.Win.ValueListItem iMonths = cbe.Items.Add(AyaUnitsOfTime.Months, Util._ControlText.GetLocalizedText(global::A.W.A(92890)));
              Infragistics.Win.ValueListItem iyears = cbe.Items.Add(AyaUnitsOfTime.Years, Util._ControlText.GetLocalizedText(global::A.W.A(92939)));
              Infragistics.Win.ValueListItem iSun = cmbDayOfWeek.Items.Add(AyaDayOfWeek.Sunday, Util._ControlText.GetLocalizedText(global::A.W.A(92402)));
              Infragistics.Win.ValueListItem Imon = cmbDayOfWeek.Items.Add(AyaDayOfWeek.Monday, Util._ControlText.GetLocalizedText(global::A.W.A(92435)));
              Infragistics.Win.ValueListItem iTue = cmbDayOfWeek.Items.Add(AyaDayOfWeek.Tuesday, Util._ControlText.GetLocalizedText(global::A.W.A(92474)));
              Infragistics.Win.ValueListItem iWed = cmbDayOfWeek.Items.Add(AyaDayOfWeek.Wednesday, Util._ControlText.GetLocalizedText(global::A.W.A(92515)));
              Infragistics.Win.ValueListItem iThur = cmbDayOfWeek.Items.Add(AyaDayOfWeek.Thursday, Util._ControlText.GetLocalizedText(global::A.W.A(92560)));
              Infragistics.Win.ValueListItem iFri = cmbDayOfWeek.Items.Add(AyaDayOfWeek.Friday, Util._ControlText.GetLocalizedText(global::A.W.A(92603)));
              Infragistics.Win.ValueListItem iSat = cmbDayOfWeek.Items.Add(AyaDayOfWeek.Saturday, Util._ControlText.GetLocalizedText(global::A.W.A(92642)));
              Infragistics.Win.ValueListItem iMNth = cmbDayOfWeek.Items.Add(AyaDayOfWeek.AnyDayOfWeek, Util._ControlText.GetLocalizedText(global::A.W.A(92685)));
              break;

            // Quotes fill cmbPreparedBy and cmbQuoteStatus. A preparer is added only when
            // PreparedByID is not empty.
            case WorkorderTypes.Quote:
            case WorkorderTypes.TemplateQuote:
              if (workorder.WorkorderQuote.PreparedByID != System.Guid.Empty)
              {
                // This looks up the preparer's name in userpickcache by the ID's string form, so it expects
                // that user to be in userpickcache. The item is added and selected here, so a saved preparer
                // still shows when FillPreparedByList is not called.
                Infragistics.Win.ValueListItem nli1 = cmbPreparedBy.Items.Add(workorder.WorkorderQuote.PreparedByID, userpickcache[workorder.WorkorderQuote.PreparedByID.ToString()].Name);
                cmbPreparedBy.SelectedItem = nli1;
             
              }        
              
              // Six quote statuses are added with WorkorderQuoteStatusTypes values, and Submitted
              // is listed first.
              Infragistics.Win.ValueListItem iWaiting = cmbQuoteStatus.Items.Add(WorkorderQuoteStatusTypes.Submitted, Util._ControlText.GetLocalizedText(global::A.W.A(95065)));
              cmbQuoteStatus.Items.Add(WorkorderQuoteStatusTypes.New, Util._ControlText.GetLocalizedText(global::A.W.A(95144)));
              Infragistics.Win.ValueListItem iWon = cmbQuoteStatus.Items.Add(WorkorderQuoteStatusTypes.Awarded, Util._ControlText.GetLocalizedText(global::A.W.A(95229)));
              Infragistics.Win.ValueListItem iLost = cmbQuoteStatus.Items.Add(WorkorderQuoteStatusTypes.NotAwarded, Util._ControlText.GetLocalizedText(global::A.W.A(95314)));
              Infragistics.Win.ValueListItem iPending = cmbQuoteStatus.Items.Add(WorkorderQuoteStatusTypes.InProgress, Util._ControlText.GetLocalizedText(global::A.W.A(95397)));
              Infragistics.Win.ValueListItem iExpired = cmbQuoteStatus.Items.Add(WorkorderQuoteStatusTypes.NotAwarded2, Util._ControlText.GetLocalizedText(global::A.W.A(95468)));
              break;
          }
        }
        
        
        #region events of form

        /// <summary>
        /// Does nothing when the workorder has no client. Otherwise it loads that client by ID and
        /// shows it in a modal dialog. Nothing from the dialog is read back.
        /// </summary>
        private void ClientInfo_Click(object sender, System.EventArgs e)
        {
            if (workorder.ClientID == System.Guid.Empty)
				return;
			ClientInfoForm frm = new ClientInfoForm();
			frm.ClientToEdit = Client.GetItem(workorder.ClientID);
			// ShowDialog throws if the form is already visible, so the form is kept hidden until
			// ShowDialog shows it.
			frm.Visible = false;
			frm.ShowDialog();
        }

        /// <summary>
        /// Edits the project selected in cmbProject. When none is selected, it creates a new
        /// project, but only if AyaBizUtils.Right returns 3 or more; below 3 it returns without
        /// opening anything.
        /// </summary>
        private void ProjectEdit_Click(object sender, System.EventArgs e)
        {
              ProjectInfoForm frm = new ProjectInfoForm();
		      // The null check comes first, so the Guid unboxing runs only on a non-null combo
		      // value.
		      if ((cmbProject.Value != null) && ((System.Guid)cmbProject.Value != System.Guid.Empty))
		        frm.ProjectToEdit = Project.GetItem((System.Guid)cmbProject.Value);
		      else
		      {
		        if (AyaBizUtils.Right(global::A.W.A(70304)) < 3)
			        return;
		        frm.ProjectToEdit = Project.NewItem();
		      }
		
              frm.Visible = false;
              DialogResult dr = frm.ShowDialog();
              // On changes, ProjectID is cleared, the combo is refilled so a new or renamed
              // project is listed, and then ProjectID is set to the edited project's ID. For a new
              // project, that is the item just created.
              if (frm.ChangesMade)
              {
	            workorder.ProjectID = System.Guid.Empty;
		        Util.FillGZComboBoxWithNameIDList(global::A.W.A(117285), cmbProject, false, System.Guid.Empty, true);
			    workorder.ProjectID = frm.ProjectToEdit.ID;
              }
        }

        /// <summary>
        /// Opens the category list with the current category preselected. On changes, it clears the
        /// category, refills cmbCategory and reselects the dialog's choice.
        /// </summary>
        private void CategoryList_Click(object sender, System.EventArgs e)
        {
		      GenericListForm frm = new GenericListForm();
		      WorkorderCategories wc = WorkorderCategories.GetItems();
		      frm.SelectedRecordID = cmbCategory.Value;
		      frm.GridDataSource = wc;
		      frm.ShowDialog();

		    if (frm.ChangesMade)
		    {
			    workorder.WorkorderCategoryID = System.Guid.Empty;
			    Util.FillGZComboBoxWithNameIDList(global::A.W.A(36292), cmbCategory, false, System.Guid.Empty, false);
			    // The unboxing cast needs frm.SelectedRecordID to hold a Guid when ChangesMade is
			    // true.
			    workorder.WorkorderCategoryID = (System.Guid)frm.SelectedRecordID;
		    }
        }

        /// <summary>
        /// Works like the category editor, but on the shared status list, and writes to the service
        /// status of workorder.WorkorderService.
        /// </summary>
        private void ServiceStatusList_Click(object sender, System.EventArgs e)
        {
              GenericListForm frm = new GenericListForm();
              WorkorderStatuses ws = WorkorderStatuses.GetItems();
              frm.SelectedRecordID = cmbServiceStatus.Value;
              frm.GridDataSource = ws;
              DialogResult dr = frm.ShowDialog();

              if (frm.ChangesMade)
              {
                workorder.WorkorderService.WorkorderStatusID = System.Guid.Empty;
                Util.FillGZComboBoxWithNameIDList(global::A.W.A(36327), cmbServiceStatus, false, System.Guid.Empty, false);
                // As with categories, the dialog's SelectedRecordID must be a Guid here or the
                // cast throws.
                workorder.WorkorderService.WorkorderStatusID = (System.Guid)frm.SelectedRecordID;
              }
        }

        private void PMStatusList_Click(object sender, System.EventArgs e)
        {
              GenericListForm frm = new GenericListForm();
              WorkorderStatuses ws = WorkorderStatuses.GetItems();
              frm.SelectedRecordID = cmbPMStatus.Value;
              frm.GridDataSource = ws;
              DialogResult dr = frm.ShowDialog();

              if (frm.ChangesMade)
              {
                // The same clear, refill and reselect as for the service status, but for the
                // preventive maintenance status and its combo cmbPMStatus.
                workorder.WorkorderPreventiveMaintenance.WorkorderStatusID = System.Guid.Empty;
                Util.FillGZComboBoxWithNameIDList(global::A.W.A(36327), cmbPMStatus, false, System.Guid.Empty, false);
                workorder.WorkorderPreventiveMaintenance.WorkorderStatusID = (System.Guid)frm.SelectedRecordID;
              }
        }

        /// <summary>
        /// Grows bws and panelHeader by 80 each, except on templates. ShrinkHeaderPanels undoes
        /// exactly this, so a grow then a shrink restores the original heights.
        /// </summary>
        private void GrowHeaderPanels(object sender, System.EventArgs e)
        {
            if (workorder.IsTemplate)
				return;
              bws.Height += 80;
              panelHeader.Height += 80;
        }

        /// <summary>
        /// Mirrors GrowHeaderPanels with the same template check and the same 80, so the two stay
        /// paired.
        /// </summary>
        private void ShrinkHeaderPanels(object sender, System.EventArgs e)
        {
            if (workorder.IsTemplate)
				return;
              bws.Height -= 80;
              panelHeader.Height -= 80;
        }

        private void HeaderPanel_Resize(object sender, System.EventArgs e)
        {
              //Skip this while minimized
              if (WindowState == FormWindowState.Minimized)
                return;

              //Make them an even third of the panel and then into the sub-parts
              int sup3rd = panelHeader.Width / 3;
              panelHeaderLeft.Width = sup3rd;
              panelHeaderMiddle.Width = sup3rd;
              panelHeaderRight.Width = sup3rd;

              // Example: a panelHeader width of 900 gives sup3rd 300 and sub3rd 100. fieldwidth is
              // then 300 - 100 - 16 = 184, and each label is 100 - 16 = 84 wide. Integer division
              // drops remainders, so a width of 905 gives 301 and 100.
              int sub3rd = sup3rd / 3;


              int fieldwidth = sup3rd - sub3rd;
              fieldwidth -= 16;
              int labelwidth = 16;

              // cbw, cce and lblRegion span the label column and the field together, instead of
              // sitting in one column. With the 900 example, cbw is 284 wide.
              cbw.Width = sub3rd + fieldwidth;
              cbv.Width = sub3rd - labelwidth;
              cbu.Left = sub3rd;
              cbu.Width = fieldwidth;
              cce.Width = sub3rd + fieldwidth - labelwidth;
              lblRegion.Width = sub3rd + fieldwidth;
              cmbRegion.Left = sub3rd;
              cmbRegion.Width = fieldwidth;
              bww.Width = sub3rd - labelwidth;
              bwx.Left = sub3rd;
              bwx.Width = fieldwidth;
              btnProjectEdit.Width = sub3rd - labelwidth;
              cmbProject.Left = sub3rd;
              cmbProject.Width = fieldwidth;
              btnCategoryList.Width = sub3rd - labelwidth;
              cmbCategory.Left = sub3rd;
              cmbCategory.Width = fieldwidth;
              // The last three rows get 8 more pixels of field width, which is 192 in the 900
              // example.
              fieldwidth += 8;
              bwz.Width = sub3rd - labelwidth;
              bwy.Left = sub3rd;
              bwy.Width = fieldwidth;
              cbr.Width = sub3rd - labelwidth;
              cbq.Left = sub3rd;
              cbq.Width = fieldwidth;
              bwv.Width = sub3rd - labelwidth;
              bwu.Left = sub3rd;
              bwu.Width = fieldwidth;
        }

        /// <summary>
        /// Uses the same thirds layout as the header but with no +8 step. Example: a width of 600
        /// gives sup3rd 200, sub3rd 66, fields 118 wide at left 66, and labels 50 wide.
        /// </summary>
        private void ServicePanel_Resize(object sender, System.EventArgs e)
        {
            //Bail if minimized
            if (WindowState == FormWindowState.Minimized)
              return;
            //Make them an even third of the panel and then into the sub-parts
            int sup3rd = panelService.Width / 3;
            panelServiceLeft.Width = sup3rd;
            panelServiceMiddle.Width = sup3rd;
            panelServiceRight.Width = sup3rd;
            int sub3rd = sup3rd / 3;
            int fieldwidth = sup3rd - sub3rd;
            fieldwidth -= 16;
            int labelwidth = 16;
            btnServiceStatusList.Width = sub3rd - labelwidth;
            cmbServiceStatus.Left = sub3rd;
            cmbServiceStatus.Width = fieldwidth;
            car.Width = sub3rd - labelwidth;
            cas.Left = sub3rd;
            cas.Width = fieldwidth;
            bxn.Width = sub3rd - labelwidth;
            bxm.Left = sub3rd;
            bxm.Width = fieldwidth;
            bxk.Width = sub3rd - labelwidth;
            bxl.Left = sub3rd;
            bxl.Width = fieldwidth;
        }

        /// <summary>
        /// Uses the same thirds layout for the quote panel. cmbPreparedBy adds the 16 back, so its
        /// width equals sup3rd - sub3rd.
        /// </summary>
        private void QuotePanel_Resize(object sender, System.EventArgs e)
        {
              //If minimized then skip this
              if (WindowState == FormWindowState.Minimized)
                  return;
              //Make everything an equal third
              int sup3rd = panelQuote.Width / 3;
              panelQuoteLeft.Width = sup3rd;
              panelQuoteMiddle.Width = sup3rd;
              panelQuoteRight.Width = sup3rd;
              int sub3rd = sup3rd / 3;


              int fieldwidth = sup3rd - sub3rd;
              fieldwidth -= 16;
              int labelwidth = 16;

              cao.Width = sub3rd - labelwidth;
              cmbPreparedBy.Left = sub3rd;
              cmbPreparedBy.Width = fieldwidth+16;

              can.Width = sub3rd - labelwidth;
              bym.Left = sub3rd;
              bym.Width = fieldwidth;

              cam.Width = sub3rd - labelwidth;
              byn.Left = sub3rd;
              byn.Width = fieldwidth;

              cmbQuoteStatus.Left = sub3rd;
              cmbQuoteStatus.Width = fieldwidth;
              cax.Width = sub3rd - labelwidth;

              // From here the last two rows get fields 8 pixels wider than the rows above.
              fieldwidth += 8;

              cak.Width = sub3rd - labelwidth;
              byp.Left = sub3rd;
              byp.Width = fieldwidth;
              cal.Width = sub3rd - labelwidth;
              byo.Left = sub3rd;
              byo.Width = fieldwidth;
        }
        
        #endregion


    }

}
