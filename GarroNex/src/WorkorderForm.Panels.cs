/*
 * Lays out the strip of buttons that switches between the workorder item panels, and loads the
 * workorder's fields into the form. ShowPanels hides buttons by workorder kind and the user's
 * rights, splits the strip's height evenly among the visible controls, picks icon and button sizes
 * from that share, and stacks the buttons top to bottom. Each button click passes its panel to
 * SetPanelVisible, which tracks a single current panel in pnlCurrentPanel and hides the previous
 * one. FillForm binds the header fields and the type-specific detail fields while loading is true,
 * then runs the broken-rule feedback once.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using GARRATO.WinForm.Controls;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;

namespace GarroNex
{
	/// <summary>
	/// UI class for Workorder
	/// </summary>
	public partial class WorkorderForm : Form
	{
		# region ShowPanels

		/// <summary>
		/// Needs workorder to be set; currentWorkorderItem may be null, and the icon calls below
		/// handle that. Visibility is settled first because the count of visible controls drives
		/// every size computed after it.
		/// </summary>
		private void ShowPanels()
		{

			// Loan, unit and outside-service buttons start visible only for service workorders.
			// After that, each item type whose right value is below 2 hides its button, and
			// nothing later in the method shows a hidden button again.
			pbWorkorderLoan.Visible = workorder.IsServiceWorkorder;
			pbWorkorderUnit.Visible = workorder.IsServiceWorkorder;
			pbWorkorderOutsideService.Visible = workorder.IsServiceWorkorder;
			//
			if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemLabor) < 2)
			{ pbWorkorderLabor.Visible = false; }
			if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemUnit) < 2)
			{
				panel_WorkorderOutsideService.Visible = false;
				pbWorkorderLocation.Visible = false;
			}
			if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemPart) < 2)
			{ pbWorkorderPart.Visible = false; }
			if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemTravel) < 2)
			{ pbWorkorderTravel.Visible = false; }
			if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemScheduledUser) < 2)
			{ pbWorkorderScheduleTech.Visible = false; }
			if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemTask) < 2)
			{ pbWorkorderTasks.Visible = false; }
			if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemMiscExpense) < 2)
			{ pbWorkorderUnit.Visible = false; }
			if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemLoan) < 2)
			{ pbWorkorderLoan.Visible = false; }
			if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemOutsideService) < 2)
			{ pbWorkorderOutsideService.Visible = false; }
			//
			int numPanels = 0;
			// Counts every visible child of pnlPanels, so any control in it takes a share of the
			// height. With none visible the method returns before dividing, so there is no
			// division by zero.
			foreach (Control panel in pnlPanels.Controls)
			{
				if (panel.Visible)
				{ numPanels++; }
			}
			if (numPanels < 1)
			{ return; }
			int panelSize = 0;
			// Integer division drops the remainder. A 300-pixel strip with 7 visible controls
			// gives 42 pixels each, and the leftover 6 pixels stay empty at the bottom.
			panelSize = pnlPanels.Height / numPanels;
			int panelWidth = pnlPanels.Width - 2;
			const int MARGIN = 8;
			// The button image is a square 8 pixels smaller than its slot, so a 42 slot gives
			// 34x34. A slot of 8 pixels or less, or a strip 2 pixels wide or less, makes a size
			// under 1, and the method returns with the earlier sizes left in place.
			Size buttonSize = new Size(panelSize - MARGIN, panelSize - MARGIN);
			if (buttonSize.Height < 1 || buttonSize.Width < 1 || panelWidth < 1 || panelSize < 1)
			{ return; }
			const int MAXBUTTONSIZE = 40;
			// Caps the square at 40: a 60-pixel slot would give 52 and is cut to 40x40. Height is
			// set too, since both sides are equal.
			if (buttonSize.Width > MAXBUTTONSIZE)
			{
				buttonSize.Height = MAXBUTTONSIZE;
				buttonSize.Width = MAXBUTTONSIZE;
			}

			// Icon bitmap size follows the slot height: under 24 gives 16, 24 to 31 gives 24, and
			// 32 or more gives 32. A 42-pixel slot uses 32, and a 25-pixel slot uses 24.
			int imageSize = 16;
			if (panelSize > 23 && panelSize < 32)
			{ imageSize = 24; }
			if (panelSize >= 32)
			{ imageSize = 32; }//GE32

			// The || in each call below short-circuits, so the item's Has... property is read only
			// when an item exists. The third argument is true when there is no current item or the
			// item has nothing of that kind.
			bool noCurrentItem = currentWorkorderItem == null;

			if (pbWorkorderLabor.Visible)
			{
				pbWorkorderLabor.Appearance.Image = GetMasterButtonImage(Res.MASTER_BUTTON_LABOR_ICON, imageSize, noCurrentItem || !currentWorkorderItem.HasLabor);
			}

			if (pbWorkorderLocation.Visible)
			{
				pbWorkorderLocation.Appearance.Image = GetMasterButtonImage(Res.MASTER_BUTTON_LOCATION_INFO_ICON, imageSize, noCurrentItem || !currentWorkorderItem.HasUnit);
			}

			if (pbWorkorderPart.Visible)
			{
				pbWorkorderPart.Appearance.Image = GetMasterButtonImage(Res.MASTER_BUTTON_WORKORDER_PARTS_ICON, imageSize, noCurrentItem || !currentWorkorderItem.HasParts);
			}

			if (pbWorkorderTravel.Visible)
			{
				pbWorkorderTravel.Appearance.Image = GetMasterButtonImage(Res.MASTER_BUTTON_TRAVEL_ICON, imageSize, noCurrentItem || !currentWorkorderItem.HasTravel);
			}
			if (pbWorkorderScheduleTech.Visible)
			{
				pbWorkorderScheduleTech.Appearance.Image = GetMasterButtonImage(Res.MASTER_BUTTON_TECHNICIAN_SCHEDULE_ICON, imageSize, noCurrentItem || !currentWorkorderItem.HasScheduledUsers);
			}
			if (pbWorkorderTasks.Visible)
			{
				pbWorkorderTasks.Appearance.Image = GetMasterButtonImage(Res.MASTER_BUTTON_TASKS_ICON, imageSize, noCurrentItem || !currentWorkorderItem.HasTasks);
			}
			// These three buttons get images for service templates as well as service workorders.
			if (workorder.IsServiceWorkorder || workorder.IsServiceTemplateWorkorder)
			{
				pbWorkorderUnit.Appearance.Image = GetMasterButtonImage(Res.MASTER_BUTTON_SERVICE_INFO_ICON, imageSize, noCurrentItem || !currentWorkorderItem.HasExpenses);
				pbWorkorderLoan.Appearance.Image = GetMasterButtonImage(Res.MASTER_BUTTON_LOAN_ICON, imageSize, noCurrentItem || !currentWorkorderItem.HasLoans);
				pbWorkorderOutsideService.Appearance.Image = GetMasterButtonImage(Res.MASTER_BUTTON_OUTSIDE_SERVICE_ICON, imageSize, noCurrentItem || !currentWorkorderItem.HasOutsideService);
			}
			if (HasSurvey)
			{
				// The survey image depends only on whether a current item exists, with no per-item
				// check.
				pbWorkorderSurvey.Appearance.Image = GetMasterButtonImage(Res.MASTER_BUTTON_SURVEY_ICON, imageSize, noCurrentItem);
			}

			// Image sizes, widths and heights are also set on hidden buttons. Only the Visible
			// checks above decide what shows.
			pbWorkorderLabor.ImageSize = buttonSize;
			pbWorkorderLocation.ImageSize = buttonSize;
			pbWorkorderPart.ImageSize = buttonSize;
			pbWorkorderTravel.ImageSize = buttonSize;
			pbWorkorderScheduleTech.ImageSize = buttonSize;
			pbWorkorderTasks.ImageSize = buttonSize;
			if (workorder.IsServiceWorkorder || workorder.IsServiceTemplateWorkorder)
			{
				pbWorkorderUnit.ImageSize = buttonSize;
				pbWorkorderLoan.ImageSize = buttonSize;
				pbWorkorderOutsideService.ImageSize = buttonSize;
			}
			if (HasSurvey)
			{
				pbWorkorderSurvey.ImageSize = buttonSize;
			}

			//
			pbWorkorderLabor.Width = panelWidth;
			pbWorkorderLocation.Width = panelWidth;
			pbWorkorderPart.Width = panelWidth;
			pbWorkorderTravel.Width = panelWidth;
			pbWorkorderScheduleTech.Width = panelWidth;
			pbWorkorderTasks.Width = panelWidth;
			if (workorder.IsServiceWorkorder || workorder.IsServiceTemplateWorkorder)
			{
				pbWorkorderUnit.Width = panelWidth;
				pbWorkorderLoan.Width = panelWidth;
				pbWorkorderOutsideService.Width = panelWidth;
			}
			if (HasSurvey) { pbWorkorderSurvey.Width = panelWidth; }
			//
			pbWorkorderLabor.Height = panelSize;
			pbWorkorderLocation.Height = panelSize;
			pbWorkorderPart.Height = panelSize;
			pbWorkorderTravel.Height = panelSize;
			pbWorkorderScheduleTech.Height = panelSize;
			pbWorkorderTasks.Height = panelSize;
			if (workorder.IsServiceWorkorder || workorder.IsServiceTemplateWorkorder)
			{
				pbWorkorderUnit.Height = panelSize;
				pbWorkorderLoan.Height = panelSize;
				pbWorkorderOutsideService.Height = panelSize;
			}
			if (HasSurvey) { pbWorkorderSurvey.Height = panelSize; }

			//
			int currentTop = -panelSize;
			// currentTop starts one slot above zero, so the first visible button lands at Top 0.
			// Each visible button moves it down one slot, so with 42-pixel slots the tops run 0,
			// 42, 84. The order of these checks, not the control order in pnlPanels, sets the
			// order on screen.
			if (pbWorkorderLocation.Visible)
			{
				currentTop += panelSize;
				pbWorkorderLocation.Top = currentTop;
			}
			if (pbWorkorderScheduleTech.Visible)
			{
				currentTop += panelSize;
				pbWorkorderScheduleTech.Top = currentTop;
			}
			if (pbWorkorderTasks.Visible)
			{
				currentTop += panelSize;
				pbWorkorderTasks.Top = currentTop;
			}
			if (pbWorkorderPart.Visible)
			{
				currentTop += panelSize;
				pbWorkorderPart.Top = currentTop;
			}
			if (pbWorkorderLabor.Visible)
			{
				currentTop += panelSize;
				pbWorkorderLabor.Top = currentTop;
			}
			if (pbWorkorderTravel.Visible)
			{
				currentTop += panelSize;
				pbWorkorderTravel.Top = currentTop;
			}
			// Unit, loan and outside service are stacked only for service workorders.
			if (workorder.IsServiceWorkorder)
			{
				if (pbWorkorderUnit.Visible)
				{
					currentTop += panelSize;
					pbWorkorderUnit.Top = currentTop;
				}
				if (pbWorkorderLoan.Visible)
				{
					currentTop += panelSize;
					pbWorkorderLoan.Top = currentTop;
				}
				if (pbWorkorderOutsideService.Visible)
				{
					currentTop += panelSize;
					pbWorkorderOutsideService.Top = currentTop;
				}
			}
			// The survey button is placed whenever HasSurvey is true, without checking its Visible
			// flag.
			if (HasSurvey)
			{
				currentTop += panelSize;
				pbWorkorderSurvey.Top = currentTop;
			}

		}
		#endregion

		#region ApplyToolTips

		/// <summary>
		/// Copies each button's Text into the tooltip that toolTipManager keeps for that button.
		/// The survey button's tooltip is set only when HasSurvey is true.
		/// </summary>
		private void ApplyToolTips()
		{
			toolTipManager.GetUltraToolTip(this.pbWorkorderLabor).ToolTipText = this.pbWorkorderLabor.Text;
			toolTipManager.GetUltraToolTip(this.pbWorkorderLocation).ToolTipText = this.pbWorkorderLocation.Text;
			toolTipManager.GetUltraToolTip(this.pbWorkorderPart).ToolTipText = this.pbWorkorderPart.Text;
			toolTipManager.GetUltraToolTip(this.pbWorkorderTravel).ToolTipText = this.pbWorkorderTravel.Text;
			toolTipManager.GetUltraToolTip(this.pbWorkorderScheduleTech).ToolTipText = this.pbWorkorderScheduleTech.Text;
			toolTipManager.GetUltraToolTip(this.pbWorkorderTasks).ToolTipText = this.pbWorkorderTasks.Text;
			toolTipManager.GetUltraToolTip(this.pbWorkorderUnit).ToolTipText = this.pbWorkorderUnit.Text;
			toolTipManager.GetUltraToolTip(this.pbWorkorderLoan).ToolTipText = this.pbWorkorderLoan.Text;
			toolTipManager.GetUltraToolTip(this.pbWorkorderOutsideService).ToolTipText = this.pbWorkorderOutsideService.Text;
			if (HasSurvey)
			{
				toolTipManager.GetUltraToolTip(this.pbWorkorderSurvey).ToolTipText = this.pbWorkorderSurvey.Text;
			}

		}

		#endregion

		#region ShowPanels

		/// <summary>
		/// Switches the work area to panel p. If p is already the current panel, nothing happens.
		/// Otherwise any open checklist toolbar is hidden, the previous panel is hidden, and p
		/// fills its parent, is shown and becomes pnlCurrentPanel. pnlCurrentPanel may be null, as
		/// it is before any switch, and then there is nothing to hide.
		/// </summary>
		private void SetPanelVisible(Panel p)
		{
			if (null != pnlCurrentPanel && p == pnlCurrentPanel)
			{ return; }
			// An empty name means no checklist toolbar is open. A non-empty name indexes
			// utmGarroNex.Toolbars, and clearing it stops the next switch from hiding that toolbar
			// again.
			if (tbChecklistToolbarTarget != "")
			{
				utmGarroNex.Toolbars[tbChecklistToolbarTarget].Visible = false;
				tbChecklistToolbarTarget = "";
			}

			if (null != pnlCurrentPanel)
			{ pnlCurrentPanel.Visible = false; }
			// Docking before showing lets p take its parent's whole client area as soon as it
			// appears.
			p.Dock = DockStyle.Fill;
			//show pan;
			p.Visible = true;
			pnlCurrentPanel = p;
		}
		#endregion

		#region ControlEvents


		/// <summary>
		/// Each click handler only hands its own panel to SetPanelVisible. Only the location
		/// handler does anything extra first.
		/// </summary>
		private void pbWorkorderLabor_Click(object sender, EventArgs e)
		{
			SetPanelVisible(panel_WorkorderLabor);
		}


		private void pbWorkorderLoan_Click(object sender, EventArgs e)
		{
			SetPanelVisible(panel_WorkorderLoan);
		}

		private void pbWorkorderLocation_Click(object sender, EventArgs e)
		{
			// When HasUnit is false, location selection runs before the location panel is shown.
			if (!HasUnit)
			{ LLocationSelectionFromMasterPanel(); }
			SetPanelVisible(panel_WorkorderLocation);

		}

		private void pbWorkorderPart_Click(object sender, EventArgs e)
		{
			SetPanelVisible(panel_WorkorderPart);
		}

		private void pbWorkorderScheduleTech_Click(object sender, EventArgs e)
		{
			SetPanelVisible(panel_WorkorderScheduleTech);

		}

		private void pbWorkorderTasks_Click(object sender, EventArgs e)
		{
			SetPanelVisible(panel_WorkorderTasks);
		}



		private void pbWorkorderTravel_Click(object sender, EventArgs e)
		{
			SetPanelVisible(panel_WorkorderTravel);
		}

		private void pbWorkorderUnit_Click(object sender, EventArgs e)
		{
			SetPanelVisible(panel_WorkorderUnit);
		}

		private void pbWorkorderOutsideService_Click(object sender, EventArgs e)
		{
			SetPanelVisible(panel_WorkorderOutsideService);
		}

		private void pbWorkorderSurvey_Click(object sender, EventArgs e)
		{
			SetPanelVisible(panel_WorkorderSurvey);
		}

		#endregion

		#region FillForm

		/// <summary>
		/// loading stays true for the whole binding pass and is reset only after the last step. The
		/// handler added to the workorder's broken-rules list refreshes the rule feedback whenever
		/// that list changes.
		/// </summary>
		private void FillForm()
		{
			loading = true;
			workorder.GetBrokenRulesCollection().ListChanged += new ListChangedEventHandler(WorkorderForm_ListChanged);
			FillTitleArea();

			//All types
			Util.BindField(txtName, Res.STRING_PROPERTY, workorder, Res.NAME_PROPERTY);
			Util.BindField(txtServiceNumber, Res.STRING_PROPERTY, workorder, Res.SERVICE_NUMBER_PROPERTY);
			Util.BindField(tbIssueReported, Res.STRING_PROPERTY, workorder, Res.D1_PROPERTY);
			Util.BindField(txtEstimatedServiceTime, Res.STRING_PROPERTY, workorder, Res.HOURS_ESTIMATE_PROPERTY);
			Util.BindField(txtTotalServiceTime, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder, Res.HOURS_PROPERTY);
			Util.BindField(txtCustomerWONo, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder, Res.CUSTOMER_WO_NUMBER_PROPERTY);
			Util.BindField(tbWorkPerformed, Res.NULLABLE_DECIMAL_TIME_FIELD_VALIDATION, workorder, Res.HOURS_WORK_PERFORMED_PROPERTY);
			//
			chkWorkorderCompleted.Checked = workorder.ServiceCompleted;
			chkWorkorderClosed.Checked = workorder.Closed;
			// Limits typed input in these boxes to 255 characters.
			txtName.MaxLength = 255;
			txtEstimatedServiceTime.MaxLength = 255;
			txtServiceNumber.MaxLength = 255;
			tbIssueReported.MaxLength = 255;
			txtWorkorderNumber.MaxLength = 255;
			//Template
			if (workorder.IsTemplate)
			{
				// For templates, the number box is bound to the template name instead of a number.
				Util.BindField(txtWorkorderNumber, Res.STRING_PROPERTY, workorder, Res.TEMPLATE_NAME_PROPERTY);
				Util.BindField(pbWorkorderSchedule, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder, Res.USER_CREATED_PROPERTY);
				Util.BindField(pbWorkorderPMType, Res.NULLABLE_DECIMAL_TIME_FIELD_VALIDATION, workorder, Res.WORKORDER_SUB_TYPE_PROPERTY);
			}
			//Workorder
			switch (workorder.WorkorderType)
			{
				// Each workorder type shows its own detail panel and icon and binds its detail
				// controls to the matching sub-object. Non-template types show the internal
				// reports button only when the right value is 2 or more, and then fill its list
				// with that type's two report keys. Template types always hide the button.
				case WorkorderTypes.Service:
					{
						if (AyaBizUtils.Right(setupDetailInternalReportsButtonText) >= 2)
						{ utmGarroNex.Tools[internalReportsButtonInMainMenuName].SharedProps.Visible = true; Util.ReportFillList(utmGarroNex.Tools[internalReportsListInMainMenuName], WorkorderServiceList.ReportKey, WorkorderServiceDetailedReportData.ReportKey); }
						else
						{ utmGarroNex.Tools[internalReportsButtonInMainMenuName].SharedProps.Visible = false; }

						panelMaster.Visible = true;
						this.Icon = AyaRes.ServiceWorkorder16icon;
						Util.BindField(cbTransitionWorkorderType, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderService, "TransitionWorkorderTypeNotLoading");
						Util.BindField(tbCustomerContactNameWo, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderService, "CustomerContactName");
						Util.BindField(cbPriority, Res.STRING_PROPERTY, workorder.WorkorderService, "Priority");
						Util.BindField(cbWorkorderCategory, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderService, "WorkorderCategory");
					}
					break;
				// Same bindings as Service except Priority, which stays unbound here.
				case WorkorderTypes.Template:
					utmGarroNex.Tools[internalReportsButtonInMainMenuName].SharedProps.Visible = false;
					panelMaster.Visible = true;
					this.Icon = AyaRes.Template16icon;
					Util.BindField(cbTransitionWorkorderType, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderService, "TransitionWorkorderTypeNotLoading");
					Util.BindField(tbCustomerContactNameWo, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderService, "CustomerContactName");
					Util.BindField(cbWorkorderCategory, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderService, "WorkorderCategory");
					break;
				case WorkorderTypes.PM:
					if (AyaBizUtils.Right(setupDetailInternalReportsButtonText) >= 2)
					{ utmGarroNex.Tools[internalReportsButtonInMainMenuName].SharedProps.Visible = true; Util.ReportFillList(utmGarroNex.Tools[internalReportsListInMainMenuName], WorkorderPMList.ReportKey, WorkorderPMDetailedReportData.ReportKey); }
					else
					{ utmGarroNex.Tools[internalReportsButtonInMainMenuName].SharedProps.Visible = false; }

					panelPM.Visible = true;
					this.Icon = AyaRes.PreventiveMaintenance16icon;
					Util.BindField(caPMCode, Res.NULLABLE_DECIMAL_TIME_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "PreventiveMaintenance");
					Util.BindField(txtPMRouteID, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "RouteID");
					Util.BindField(txtPMRouteSortOrder, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "RouteSortOrder");
					Util.BindField(txtWorkorderTypeDetailPMDone, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "PMDone");
					Util.BindField(txtWorkorderTypeDetailFrequencyActivityItem, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "PMActivityItem");
					Util.BindField(txtWorkorderTypeDetailItemExternalID, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "PMExternalID");
					Util.BindField(txtWorkorderTypeDetailInspectionLocation, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "PMLocation");
					Util.BindField(txtFrequencyDescription, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "PMFrequency");
					Util.BindField(cbWorkorderCategoryPM, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "WorkorderCategory");

					break;
				// Same bindings as PM, with the template icon and no reports button.
				case WorkorderTypes.PMTemplate:
					{
						utmGarroNex.Tools[internalReportsButtonInMainMenuName].SharedProps.Visible = false;
						panelPM.Visible = true;
						this.Icon = AyaRes.Template16icon;
						Util.BindField(caPMCode, Res.NULLABLE_DECIMAL_TIME_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "PreventiveMaintenance");
						Util.BindField(txtPMRouteID, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "RouteID");
						Util.BindField(txtPMRouteSortOrder, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "RouteSortOrder");
						Util.BindField(txtWorkorderTypeDetailPMDone, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "PMDone");
						Util.BindField(txtWorkorderTypeDetailFrequencyActivityItem, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "PMActivityItem");
						Util.BindField(txtWorkorderTypeDetailItemExternalID, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "PMExternalID");
						Util.BindField(txtWorkorderTypeDetailInspectionLocation, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "PMLocation");
						Util.BindField(txtFrequencyDescription, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "PMFrequency");
						Util.BindField(cbWorkorderCategoryPM, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderPreventiveMaintenance, "WorkorderCategory");
					}
					break;
				case WorkorderTypes.Quote:
					if (AyaBizUtils.Right(setupDetailInternalReportsButtonText) >= 2)
					{ utmGarroNex.Tools[internalReportsButtonInMainMenuName].SharedProps.Visible = true; Util.ReportFillList(utmGarroNex.Tools[internalReportsListInMainMenuName], WorkorderQuoteList.ReportKey, WorkorderQuoteDetailedReportData.ReportKey); }
					else
					{ utmGarroNex.Tools[internalReportsButtonInMainMenuName].SharedProps.Visible = false; }
					panelQuote.Visible = true;
					this.Icon = AyaRes.Quote16icon;
					Util.BindField(txtWorkorderTypeDetailQuoteLaborCost, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderQuote, "QuoteLabor");
					Util.BindField(txtWorkorderTypeDetailQuoteServiceCost, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderQuote, "QuoteService");
					Util.BindField(txtWorkorderTypeDetailQuotePartsCost, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderQuote, "QuoteParts");
					Util.BindField(txtWorkorderTypeDetailQuoteOtherCost, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderQuote, "QuoteOther");
					Util.BindField(txtWorkorderTypeDetailQuoteTravelCost, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderQuote, "QuoteTravel");
					Util.BindField(txtWorkorderTypeDetailQuoteTaxCode, Res.STRING_PROPERTY, workorder.WorkorderQuote, "QuoteTaxCode");
					txtWorkorderTypeDetailQuoteTaxCode.MaxLength = 255;
					Util.BindField(chkWorkorderQuoteWarranty, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderQuote, "Warranty");
					break;
				// Same bindings as Quote, including the 255 limit on the tax code, with the
				// template icon and no reports button.
				case WorkorderTypes.QuoteTemplate:
					utmGarroNex.Tools[internalReportsButtonInMainMenuName].SharedProps.Visible = false;
					panelQuote.Visible = true;
					this.Icon = AyaRes.Template16icon;
					Util.BindField(txtWorkorderTypeDetailQuoteLaborCost, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderQuote, "QuoteLabor");
					Util.BindField(txtWorkorderTypeDetailQuoteServiceCost, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderQuote, "QuoteService");
					Util.BindField(txtWorkorderTypeDetailQuotePartsCost, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderQuote, "QuoteParts");
					Util.BindField(txtWorkorderTypeDetailQuoteOtherCost, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderQuote, "QuoteOther");
					Util.BindField(txtWorkorderTypeDetailQuoteTravelCost, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderQuote, "QuoteTravel");
					Util.BindField(txtWorkorderTypeDetailQuoteTaxCode, Res.STRING_PROPERTY, workorder.WorkorderQuote, "QuoteTaxCode");
					txtWorkorderTypeDetailQuoteTaxCode.MaxLength = 255;
					Util.BindField(chkWorkorderQuoteWarranty, Res.NULLABLE_STRING_FIELD_VALIDATION, workorder.WorkorderQuote, "Warranty");
					break;
			}
			// A band depth of 1 limits these grids to their top level of rows.
			ugridClauses.DisplayLayout.MaxBandDepth = 1;
			ugBilling.DisplayLayout.MaxBandDepth = 1;
			ugridServiceCategories.DisplayLayout.MaxBandDepth = 1;
			// The active clause row index is saved before the grid is rebound, with -1 meaning no
			// row was active. It is activated again afterwards only when the connection uses the
			// data portal.
			int savedRow = -1;
			if (ugridClauses.ActiveRow != null) { savedRow = ugridClauses.ActiveRow.Index; }
			Util.BindField(ugridClauses, GlobalDataDictionary.List_CALCULATED_REFERENCE_PROPERTY, workorder, Res.USER_NOTICES_PROPERTY);
			if (savedRow != -1)
			{
				if (AyaBizUtils.GarroNexConnectionSetting.UsingDataPortal)
				{ ugridClauses.Rows[savedRow].Activate(); }
			}
			Util.BindField(cbLock, Res.NULLABLE_DECIMAL_TIME_FIELD_VALIDATION, workorder, Res.LOCK_PROPERTY);


			// Runs the rule feedback once so the display matches the state after binding. The
			// handler ignores its arguments, so passing nulls works.
			WorkorderForm_ListChanged(null, null);
			loading = false;
		}
		#endregion //fill form

		/// <summary>
		/// Refreshes the broken-rule display ebBrokenRules from the workorder whenever its
		/// broken-rules list changes.
		/// </summary>
		void WorkorderForm_ListChanged(object sender, ListChangedEventArgs e)
		{
			Util.BrokenRuleFeedback(this, workorder, ebBrokenRules);
		}
		#region FillTitleArea
		/// <summary>
		/// Templates show NameAndAddress in tbTitleBarNamePhoneAddress, and other workorders show
		/// it in tbTitleBarCustomerName. The other box is not written.
		/// </summary>
		private void FillTitleArea()
		{
			if (workorder.IsTemplate)
			{ tbTitleBarNamePhoneAddress.Text = workorder.NameAndAddress; }
			else
			{ tbTitleBarCustomerName.Text = workorder.NameAndAddress; }
		}
		#endregion

	}//class
}//ns
