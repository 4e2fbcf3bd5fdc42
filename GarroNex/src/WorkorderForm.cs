using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using GARRATO;
using GARRATO.GarroNex.BLL;
using CSLA;
using System.Drawing;

namespace GarroNex
{
	//===============================================
	#region Workorder form
	//===============================================
	public partial class WorkorderForm : System.Windows.Forms.Form
	{
	
		//Tells parent that a cancel or save has occured and this form is going away
		public event WorkorderUpdated WorkorderUpdated;

		private void FormLoadEvent(object sender, System.EventArgs e)
		{
			helpProvider.HelpNamespace = Util.BaseHelpUrl + "wohelp/rights_to_workorders.htm";

			//Immediate cursor feedback
			System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

			// The form stays hidden while it is built so that a half-drawn window is not shown. It
			// is shown again further down, before the grids are sized.
			Visible = false;

			// The form closes right away in Lite mode or when rights are below ModifyOn. The
			// return keeps the rest of the setup from running on a closing form.
			if (AyaBizUtils.Lite == true)
			{
				DialogResult dr=MessageBox.Show("IncompleteLiteDisabledMsg");
				Close();
				return;
			}

			//As is the case with all forma we close if user has no rights
			if ((int)workorder.Rights < (int)SecurityLevelTypes.ReadOnly)
			{
				DialogResult dr = MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("AUserRightsAddNoModifyAccess"), Util._ControlText.GetLocalizedText("Workorder")));
				Close();
				return;
			}

			//Resolve Bankable object
			bankableResolved = workorder.BankableResolved();

			//Instantiate and set editing conainer
			gridDateEditor = new Infragistics.Win.ControlContainerEditor();
			gridDateEditor.EditingControl = gridDatePicker;

			//Get one and only entry of associated item object that we need to view and/or edit
			if (workorder.WorkorderItems.Count > 0)
			{
				// Only the first workorder item is used. currentWorkorderItem stays null when there are none, so
				// later code must allow for that.
				currentWorkorderItem = workorder.WorkorderItems[0];
			}
			else
			{
				currentWorkorderItem = null;
			}

			//Load most dropdown lists
			LoadLists();

			//Form customization restoration of location and size to previous
			//note that the default values have been set by the windows designer, this will only
			//restore them if there is a customization record to pick up()
			int splitterPos = 0;
			Util.LoadFormCustomization(
				"WorkorderForm", this, utmGarroNex, false,
				ref splitterPos);

			//Set the splitter position for this form
			splitter.SplitPosition = splitterPos;

			//Report Helper insert
            Util.PluginInsertMenu(utmGarroNex, new Util.PluginMenuOptionData(
                true, workorder.RootObjectType, workorder, null));

			//Create and insert specific new links menu options from reporter plugin database
			Util.ShowAllInsertMenu(utmGarroNex, new TypeAndID(RootObjectTypes.Client, workorder.ClientID), this);

			//Localize helpter inserters
			Util.LocalizeHelperInsertMenu(utmGarroNex, this);

			//Localization of all controls                        
			Util.Localize(this);


			#region repositioning and docking of toolbars
			foreach (Infragistics.Win.UltraWinToolbars.UltraToolbar tb in utmGarroNex.Toolbars)
			{
				// The Plugins toolbar is docked in the first column and all other toolbars in the
				// second, all on row 0.
				if (tb.Key == "Plugins")
				{
					tb.DockedColumn = 0;
					tb.DockedRow = 0;
				}
				else
				{
					tb.DockedColumn = 1;
					tb.DockedRow = 0;
				}
			}
			#endregion repositioning and docking of toolbars

			FillListsForWorkorder();

			m_panelsSized = false;

			ResizePanels();
			RefreshPartList();
			ShowTypePanelAndItems();
			SetPanelButtonsVisible();

			SetPanelVisible(panelUnit);

            //Show cursor back to default
			System.Windows.Forms.Cursor.Current = Cursors.Default;

			HideContextToolbars();
			SyncClosedAndServiceCompletedBoxes();

            //Collect form controls for hide/unhide functionality
            hiddenControlsKey = Name + ".WorkorderType." + workorder.WorkorderType.ToString() + ".HiddenCtrl";
            // The recursive scan is skipped when no controls have been hidden at all.
            if (Util.GlobalSettings.HiddenControls.Count > 0)
            {
                CollectHiddenControls(hiddenControlsKey, this);
            }
			
            //we're visible now bay-be!
			Visible = true;

			//Grid autocollapse
			FormGridAutoCollapse();

			GoToStartLocation();

			// The resize is run by hand once the form is visible so that panel heights are set for
			// the first layout.
			FormResize(null, null);
			
			//If the client has pop up notes, then show them this is a nice place for this code because we know the window has been
			//completely drawn and this is a modal situation whcih will leave the window's painting half done
			if (workorder.ClientID != Guid.Empty)
			{
				string s = ClientPopUpNotesFetcher.GetNotes(workorder.ClientID);
				//We can't very well tell the user that they have pop up notes on clients if the fetch comes back empty
				if (s != "")
				{
					DialogResult dr=MessageBox.Show(s, Util._ControlText.GetLocalizedText("WindowTitleClientNote1"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				}
			}
                        
            
			//Fit on screen
            int screenErrIdx = new FormScreenFitter(this).Fit(FormScreenFitter.FitMode.MoveOnScreen);

            // The parent handlers are attached only when the main grid or schedule window exists.
            if (Util._MainForm != null && Util._MainForm.frmMainGrid != null)
                this.WorkorderUpdated += new WorkorderUpdated(Util._MainForm.frmMainGrid.w_WorkorderUpdated);

            if (workorder.IsServiceWorkorder && Util._MainForm != null && Util._MainForm.frmMainSchedule != null)
            {
                //Update the main schedule workorder box if this workorder becomes part of the schedule
                this.WorkorderUpdated += new WorkorderUpdated(Util._MainForm.frmMainSchedule.w_WorkorderUpdated);
            }

			//Back color
			panelPartsToolbar.BackColor = Color.Honeydew;

			//We need to know when application is idle and then to resize
			Application.Idle += new System.EventHandler(FormMinimize);
		}
		#region Customization of interface hide/unhide
		private void ToggleHiding(bool HideAll)
        {
            if (HideAll == true)
            {
                //cretae the control button collection
                hideButtons = new System.Collections.Generic.List<Button>();
                //Locate and button all hideable controls
                HideableChildFinder(this, HideAll);
                m_hideButtonsShowing = true;
                //bring the buttons to front so they can be clicked
                foreach (Button b in hideButtons) b.BringToFront();
            }
            else
            {
                //Locate and button all hideable controls
                HideableChildFinder(this, HideAll);
                m_hideButtonsShowing = false;
                //Remove buttons
                foreach (Button b in hideButtons)
                {
                    // Each button is removed from the parent it was added to in
                    // HideableChildFinder, then disposed, so no stray buttons remain on the form.
                    b.Parent.Controls.Remove(b);
                    b.Dispose();
                }
                hideButtons.Clear();

                //Recollect hidden setting since the user may have toggled while in edit mode
                CollectHiddenControls(hiddenControlsKey, this);

                SyncClosedAndServiceCompletedBoxes();

                //Now save the settings to font and such because the user could have edited the form
                //as well
                if (Util.GlobalSettings.IsSavable == true)
                {
                    // Every pending edit level must be applied before Save. Otherwise the
                    // hidden-control and font changes made during editing would not be saved.
                    while (Util.GlobalSettings.IsEditing == true)
                        Util.GlobalSettings.ApplyEdit();
                    // Save returns a new object, so the global reference is replaced with it.
                    Util.GlobalSettings = (GARRATO.GarroNex.BLL.Global)Util.GlobalSettings.Save();
                }
            }

       }
        private static void ColorAppearance(Infragistics.Win.AppearanceBase ap, bool reset, bool visible)
        {

            // Reset returns the appearance to its default. Visible controls get a plain green back
            // colour. Hidden ones get a salmon checkerboard.
            if (reset == true)
            {
                ap.ResetBackColor();
                ap.ResetBackColor2();
                ap.ResetBackHatchStyle();
                return;
            }

            if (visible == true)
            {
                ap.ResetBackColor2();
                ap.ResetBackHatchStyle();
                ap.BackColor = Color.LightGreen;
                return;
            }


            ap.ResetBackColor();
            ap.BackColor2 = Color.LightSalmon;
            ap.BackHatchStyle = Infragistics.Win.BackHatchStyle.LargeCheckerBoard;
        }
        private void HideableChildFinder(Control p, bool HideAll)
        {
            // Only the first control tagged "HIDE..." on a branch is checked directly. Its
            // children are still searched, so nested hideable controls get their own button.
            if(p.Tag==null || !p.Tag.ToString().StartsWith("HIDE"))
                foreach (Control c in p.Controls)
                    HideableChildFinder(c, HideAll);
            else
            {
                // The visibility is read before ColorControl recolours the control, so the button colour
                // matches the state the control had on entry.
                bool visible = p.Visible;

                ColorControl(p, HideAll, p.Visible);

                if (HideAll == true)
                {
                    //create a button on the dialog to toggle the tag hidden
                    Button b = new Button();
                    b.Click += new EventHandler(this.HideableToggle_Click);
                    b.Tag = p;
                    b.Location = p.Location;
                    b.Size = new System.Drawing.Size(10, 20);
                    if (visible == true)
                        b.BackColor = Color.Green;
                    else
                        b.BackColor = Color.Red;
                    p.Parent.Controls.Add(b);
                    hideButtons.Add(b);
                }

                foreach (Control c in p.Controls)
                    HideableChildFinder(c, HideAll);
            }
        }
        private void HideableToggle_Click(object sender, EventArgs e)
        {
            Button b = sender as Button;
            Control oc = b.Tag as Control;

            //formdbkey + sControl name
            string fDBKey = hiddenControlsKey + ";" + oc.Name;

            // The button colour is the only record of the current state. Green means shown, so a
            // click on green hides the control and stores its key.
            bool visible = b.BackColor == Color.Green;
            if (visible == true)
            {
                b.BackColor = Color.Red;
                Util.GlobalSettings.AddHiddenControl(fDBKey);
            }
            else
            {
                b.BackColor = Color.Green;
                Util.GlobalSettings.RemoveHiddenControl(fDBKey);
            }

            ColorControl(oc, true, !visible);
        }
        private static void CollectHiddenControls(string FormDatabaseKey, Control P)
        {
            object o = P.Tag;

            // A control is only ever hidden here, never shown again, so a key that was removed
            // takes effect only on the next load.
            if (o != null && P.Tag.ToString().StartsWith("HIDE"))
            {
                string fDBKey = FormDatabaseKey + ";" + P.Name;
                if (Util.GlobalSettings.HiddenControls.Contains(fDBKey))
                {
                    P.Visible = false;
                }
            }
            foreach (Control c in P.Controls)
                CollectHiddenControls(FormDatabaseKey, c);
        }
        #endregion

        private void FormCancelEvent(object sender, System.ComponentModel.CancelEventArgs e)
		{
			//If this is a close notification (called by us) then don't do anything but close
			if (m_closingWithoutPrompt == false)
			{
				//only prompt if it needs saving
				if (!RecordUpdate(RecordActionType.PromptToSave))
				{
					// Close is cancelled when the save prompt does not return true, which keeps
					// the form open with its data.
					e.Cancel = true;
					return;
				}
			}

            //Disconnect idle event handler
            Application.Idle -= new EventHandler(FormMinimize);

            HideContextToolbars();

            //save grid settings
            SaveGridLayoutsOnClosing();

            //Save form customizations
            Util.SaveFormCustomization(
                "WorkorderForm", this, utmGarroNex, false,
                splitter.SplitPosition);
        }

        private void SaveGridLayoutsOnClosing()
        {
			//Strategically name layouts so that changes in the future can be coped with

			//Main section
			string sBaseName = "SG";
			// Template and normal workorders keep separate main grid layouts.
			string bStr = (workorder.IsTemplate == true) ? "Template" : "";
			Util.SaveGridLayout(sBaseName + bStr, "", "", gridItems);

			// A grid layout is saved only when its flag is set, so layouts for grids that were
			// never set up are not overwritten.
			if (m_expensesLayoutCompleted == true)
				Util.SaveGridLayout("WOI", "", "", ultraGrid1);

			if (m_loansLayoutCompleted == true)
				Util.SaveGridLayout("WOSchedUsers", "", "", gridLoans);

			if (m_laborLayoutCompleted == true)
				Util.SaveGridLayout("WOExpenses", "", "", gridLabor);

			if (m_partsLayoutCompleted == true)
				Util.SaveGridLayout("WOAssetList", "", "", gridParts);

			if (m_partRequestsLayoutCompleted == true)
				Util.SaveGridLayout("WOLoanItems", "", "", gridPartRequests);

			if (m_scheduledUsersLayoutCompleted == true)
				Util.SaveGridLayout("WOStdText", "", "", gridScheduledUsers);

			if (m_tasksLayoutCompleted == true)
				Util.SaveGridLayout("WOPluginList", "", "", tasksugrid);

			if (m_travelLayoutCompleted == true)
				Util.SaveGridLayout("WOTask", "", "", gridTravel);
		}

		private void LoadLists()
		{
			//Everything gets loaded, some of these are checked for init
			//priorities
			prioritycache = PriorityPickList.GetList();

			//units (conditional on configuraiton)
			unitcache = UnitPickList.GetListByClient(workorder.ClientID);

			//Rates lists
			if (workorder.IsTemplate == true)
			{
				// Templates get all active rates. Otherwise the rates come from the resolved
				// contract when there is one.
				ratecache = RatePickList.GetListAllActiveRates();
			}
			else
			{
				Contract c = workorder.ContractResolved();
				if (c == null)
					ratecache = RatePickList.GetList(true);
				else
					ratecache = RatePickList.GetListWithContract(workorder.ContractIDResolved());
			}

			//Users
			usercache = UserListScheduleable.GetList();
			userpickcache = UserPickList.GetList(false);

			//tax codes
			taxcodecache = TaxCodeList.GetList(workorder.ListOfTaxCodesSelected());

			//Vendors
			vendorcache = VendorPickList.GetList();

			//Tasks
			taskcache = TaskPickList.GetList();

			//Loan items
			loanitemcache = LoanItemPickList.GetList(true);

			//Parts warehouse
			warehousecache = PartWarehousePickList.GetActiveOnlyListWithExceptions(workorder.ListOfPartWarehousesSelected());

			//Workorder item types
			itemtypecache = WorkorderItemTypePickList.GetList();

			//User's valid warehouse list
			userValidWarehouseIDs = PartWarehouse.UserValidWarehouseIdList(User.CurrentThreadUserID, Guid.Empty);
        }
		
        private void FormResize(object sender, System.EventArgs e)
		{
			#region manual resizing
			// Nothing is resized while the window is minimized.
			if (WindowState == FormWindowState.Minimized) return;

			//Adjust window elements based on window size
			int nVerticalAdjustmentHeight = 16;

			panelHeader.Height = 120 + nVerticalAdjustmentHeight;
			panelService.Height = 66 + nVerticalAdjustmentHeight;
			panelQuote.Height = 114 + nVerticalAdjustmentHeight;

			FormGridAutoCollapse();

			// cdh may not exist yet, so it is checked before its height is copied from panelButtons.
			if (cdh != null)
				cdh.Height = panelButtons.Height;

			#endregion

		}

		//Size the panel holding the main grid to its rows, up to a quarter of the form height
		private void FormGridAutoCollapse()
		{
			if (gridItems.Visible && gridItems.Rows.Count > 0)
			{
				int nVerticalAdjustmentHeight = 16;
				int nMaxHeight = DisplayRectangle.Height / 4;
				// Each row's height is taken from the first row and two extra rows are counted.
				// Example: 10 rows of 20 px plus a 24 px header gives 20*12+24 = 264, capped at a
				// quarter of the display height.
				int nHeight = gridItems.Rows[0].Height * (gridItems.Rows.Count + 2);
				nHeight += gridItems.DisplayLayout.Bands[0].Header.Height;
				if (nHeight > nMaxHeight)
					nHeight = nMaxHeight;
				panelItems.Height = nHeight + nVerticalAdjustmentHeight;
			}
		}

        private void FormMinimize(object sender, System.EventArgs e)
		{
			FormWindowState WS = this.WindowState;
			
			if (WS == FormWindowState.Minimized) return;

			if (m_panelsSized == false)
				ResizePanels();
		}

		//Image for a grid at a given size, optionally marked as incomplete
		private Image GetImageForGrid(string sGridName, int size, bool highlight)
		{
			// An unknown grid name or a size other than 16, 24 or 32 gives null. ImageIncomplete
			// is still called on that null when highlight is true.
			Image imgReturn = null;

			switch (sGridName)
			{
				//WO item types
				case "WOItemLaborDT":
					switch (size)
					{
						case 16:
							imgReturn = Properties.Resources.Labor16;
							break;
						case 24:
							imgReturn = Properties.Resources.Labor24;
							break;
						case 32:
							imgReturn = Properties.Resources.Labor32;
							break;
					}
					break;

				case "WOItemUnitDT":
					switch (size)
					{
						case 16:
							imgReturn = Properties.Resources.Unit16;
							break;
						case 24:
							imgReturn = Properties.Resources.Unit24;
							break;
						case 32:
							imgReturn = Properties.Resources.Unit32;
							break;
					}
					break;

				case "WOItemPartDT":
					switch (size)
					{
						case 16:
							imgReturn = Properties.Resources.Part16;
							break;
						case 24:
							imgReturn = Properties.Resources.Part24;
							break;
						case 32:
							imgReturn = Properties.Resources.Part32;
							break;
					}
					break;

				case "WOItemTravelDT":
					switch (size)
					{
						case 16:
							imgReturn = Properties.Resources.Travel16;
							break;
						case 24:
							imgReturn = Properties.Resources.Travel24;
							break;
						case 32:
							imgReturn = Properties.Resources.Travel32;
							break;
					}
					break;

				//Workorder grids
				case "WOSchedUsers":
					switch (size)
					{
						case 16:
							imgReturn = Properties.Resources.ScheduledUser16;
							break;
						case 24:
							imgReturn = Properties.Resources.ScheduledUser24;
							break;
						case 32:
							imgReturn = Properties.Resources.ScheduledUser32;
							break;
					}
					break;

				case "WOTask":
					switch (size)
					{
						case 16:
							imgReturn = Properties.Resources.Task16;
							break;
						case 24:
							imgReturn = Properties.Resources.Task24;
							break;
						case 32:
							imgReturn = Properties.Resources.Task32;
							break;
					}
					break;

				case "WOExpenses":
					switch (size)
					{
						case 16:
							imgReturn = Properties.Resources.MiscExpense16;
							break;
						case 24:
							imgReturn = Properties.Resources.MiscExpense24;
							break;
						case 32:
							imgReturn = Properties.Resources.MiscExpense32;
							break;
					}
					break;

				case "WOLoanItems":
					switch (size)
					{
						case 16:
							imgReturn = Properties.Resources.Loan16;
							break;
						case 24:
							imgReturn = Properties.Resources.Loan24;
							break;
						case 32:
							imgReturn = Properties.Resources.Loan32;
							break;
					}
					break;

				case "WOOutsideService":
					switch (size)
					{
						case 16:
							imgReturn = Properties.Resources.OutsideService16;
							break;
						case 24:
							imgReturn = Properties.Resources.OutsideService24;
							break;
						case 32:
							imgReturn = Properties.Resources.OutsideService32;
							break;
					}
					break;

				case "WOCustomFields":
					switch (size)
					{
						case 16:
							imgReturn = Properties.Resources.CustomFields16;
							break;
						case 24:
							imgReturn = Properties.Resources.CustomFields24;
							break;
						case 32:
							imgReturn = Properties.Resources.CustomFields32;
							break;
					}
					break;
			}

			//If "highlight" is true then toss on a little "changed" indicator if doing an incomplete thing
			
			if (highlight == false)
				return imgReturn;

			return Util.ImageIncomplete(imgReturn);
			
		}




	}
	#endregion
}
