/*
 * Hosts an end-user report designer that edits one stored report template against a sample data
 * set supplied by the caller. The constructor stores the Report record and the ReportDataSet. Load
 * checks the user's rights, restores the saved window layout and calls LoadReportIntoDesigner,
 * which rebuilds an XtraReport from the stored layout, binds the sample data and opens it in
 * ReportDesigner1. The DesignerLoaded handler then trims the designer's commands and toolbox.
 * Save, Save As, Delete and window closing all go through MakeSureActionPermitted, which writes
 * the designer layout into the Report record and saves it through the business object.
 * m_IsReportChanged mirrors the designer's edit state, myCanClose lets FormClosing skip its prompt
 * after a branch has already decided, and m_SaveReport is exposed as ChangesMade.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

using DevExpress.XtraReports;
using DevExpress.XtraReports.UI;
using DevExpress.XtraReports.UserDesigner;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraBars.Docking;
using DevExpress.XtraBars.Docking.Helpers;


using System.IO;
using GARRATO.GarroNex.BLL;
using CSLA;



namespace GarroNex
{
	/// <summary>
	/// One instance edits one Report at a time, but the record can be swapped during the session:
	/// Save As puts a new item in myReport, and SaveOnly puts in the object returned by Save. Code
	/// should read the myReport field rather than keep the constructor argument.
	/// </summary>
	public class ReportEditor2 : System.Windows.Forms.Form
	{
		/// <summary>
		/// The business record being edited. Its stored content and size decide how
		/// LoadReportIntoDesigner builds the designer report.
		/// </summary>
		Report myReport;
		/// <summary>
		/// Set once in the constructor and never null afterwards. Its table count picks the binding
		/// scheme in LoadReportIntoDesigner and decides whether AddNewDataSource is hidden in
		/// ReportDesignerSetup.
		/// </summary>
		ReportDataSet myReportDataSet;
		/// <summary>
		/// Set true only by the delete and save-and-exit branches of MakeSureActionPermitted, right
		/// before they call Close. This lets FormClosing skip a second save prompt.
		/// </summary>
		bool myCanClose;
		/// <summary>
		/// Each LoadReportIntoDesigner call replaces this field with a newly built report. The save
		/// branches serialize ReportDesigner1.Report, the report the designer currently shows.
		/// </summary>
		XtraReport m_ActiveReport;
		/// <summary>
		/// Starts false, so a report that has just been opened counts as unchanged until the
		/// designer reports a change.
		/// </summary>
		bool m_IsReportChanged = false;
		/// <summary>
		/// Backs ChangesMade. It is set only after Save or DeleteItem returns without throwing, and
		/// nothing resets it.
		/// </summary>
		bool m_SaveReport = false;
		/// <summary>
		/// Counts the forced property-grid activations in dockManager1_ActiveChildChanged. Once it
		/// reaches 2 it stops growing.
		/// </summary>
		int initialVisiblePanelCount;
		/// <summary>
		/// Re-entrancy guard for dockManager1_ActiveChildChanged. It is true only while that
		/// handler assigns ActiveChild.
		/// </summary>
		bool ignoreSelect;

		private System.ComponentModel.IContainer components = null;
		private DevExpress.XtraReports.UserDesigner.XRDesignBarManager xrDesignBarManager1;
		private DevExpress.XtraReports.UserDesigner.DesignBar designBar1;
		private DevExpress.XtraBars.BarSubItem barSubItemFile;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemNewReport;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemNewReportWizard;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemOpenFile;
		/// <summary>
		/// Carries the designer's SaveFile command, and its ItemClick is also wired to
		/// barButtonItemSave_ItemClick. It starts disabled and is enabled only while ReportState is
		/// Changed.
		/// </summary>
		private DevExpress.XtraReports.UserDesigner.CommandBarItem barButtonItemSave;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem barButtonItemSaveAs;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemClose;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemExit;
		private DevExpress.XtraBars.BarSubItem barSubItemEdit;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemUndo;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemRedo;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemCut;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemCopy;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemPaste;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemDelete;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemSelectAll;
		private DevExpress.XtraBars.BarSubItem barSubItemView;
		private DevExpress.XtraReports.UserDesigner.BarReportTabButtonsListItem barReportTabButtonsListItem1;
		private DevExpress.XtraBars.BarSubItem barSubItemToolbars;
		private DevExpress.XtraReports.UserDesigner.XRBarToolbarsListItem xrBarToolbarsListItem1;
		private DevExpress.XtraBars.BarSubItem barSubItemDockPanels;
		private DevExpress.XtraReports.UserDesigner.BarDockPanelsListItem barDockPanelsListItem1;
		private DevExpress.XtraBars.BarSubItem barSubItemFormat;
		private DevExpress.XtraReports.UserDesigner.CommandColorBarItem commandColorBarItemForeColor;
		private DevExpress.XtraReports.UserDesigner.CommandColorBarItem commandColorBarItemBackColor;
		private DevExpress.XtraBars.BarSubItem barSubItemFont;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemFontBold;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemFontItalic;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemFontUnderline;
		private DevExpress.XtraBars.BarSubItem barSubItemJustify;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemJustifyLeft;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemJustifyCenter;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemJustifyRight;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemJustifyJustify;
		private DevExpress.XtraBars.BarSubItem barSubItemAlign;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemAlignLeft;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemAlignVerticalCenters;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemAlignRight;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemAlignTop;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemAlignHorizontalCenters;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemAlignBottom;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemAlignToGrid;
		private DevExpress.XtraBars.BarSubItem barSubItemMakeSameSize;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemSizeToControlWidth;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemSizeToGrid;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemSizeToControlHeight;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemSizeToControl;
		private DevExpress.XtraBars.BarSubItem barSubItemHorizontalSpacing;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemHorizSpaceMakeEqual;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemHorizSpaceIncrease;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemHorizSpaceDecrease;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemHorizSpaceConcatenate;
		private DevExpress.XtraBars.BarSubItem barSubItemVerticalSpacing;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemVertSpaceMakeEqual;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemVertSpaceIncrease;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemVertSpaceDecrease;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemVertSpaceConcatenate;
		private DevExpress.XtraBars.BarSubItem barSubItemCenterInForm;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemCenterHorizontally;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemCenterVertically;
		private DevExpress.XtraBars.BarSubItem barSubItemOrder;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemBringToFront;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemSendToBack;
		private DevExpress.XtraBars.BarSubItem barSubItemWindow;
		private DevExpress.XtraReports.UserDesigner.CommandBarCheckItem commandBarCheckItemTabbedInterface;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemCascade;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemTileHorizontal;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemTileVertical;
		private DevExpress.XtraBars.BarMdiChildrenListItem barMdiChildrenListItem1;
		private DevExpress.XtraReports.UserDesigner.DesignBar designBar2;
		private DevExpress.XtraReports.UserDesigner.DesignBar designBar3;
		private DevExpress.XtraBars.BarEditItem barEditItemFontName;
		private DevExpress.XtraReports.UserDesigner.RecentlyUsedItemsComboBox recentlyUsedItemsComboBox1;
		private DevExpress.XtraBars.BarEditItem barEditItemFontSize;
		private DevExpress.XtraReports.UserDesigner.DesignRepositoryItemComboBox designRepositoryItemComboBox1;
		private DevExpress.XtraReports.UserDesigner.DesignBar designBar4;
		private DevExpress.XtraReports.UserDesigner.DesignBar designBar5;
		private DevExpress.XtraBars.BarStaticItem barStaticItemHint;
		private DevExpress.XtraBars.Bar bar1;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemZoomOut;
		private DevExpress.XtraReports.UserDesigner.XRZoomBarEditItem xrZoomBarEditItem1;
		private DevExpress.XtraReports.UserDesigner.DesignRepositoryItemComboBox designRepositoryItemComboBox2;
		private DevExpress.XtraReports.UserDesigner.CommandBarItem commandBarItemZoomIn;
		private DevExpress.XtraBars.BarDockControl barDockControlTop;
		private DevExpress.XtraBars.BarDockControl barDockControlBottom;
		private DevExpress.XtraBars.BarDockControl barDockControlLeft;
		private DevExpress.XtraBars.BarDockControl barDockControlRight;
		private DevExpress.XtraReports.UserDesigner.XRDesignDockManager xrDesignDockManager1;
		private DevExpress.XtraReports.UserDesigner.GroupAndSortDockPanel groupAndSortDockPanel1;
		private DevExpress.XtraReports.UserDesigner.DesignControlContainer designControlContainer4;
		private DevExpress.XtraReports.UserDesigner.ErrorListDockPanel errorListDockPanel1;
		private DevExpress.XtraReports.UserDesigner.DesignControlContainer designControlContainer3;
		private DevExpress.XtraReports.UserDesigner.ToolBoxDockPanel toolBoxDockPanel;
		private DevExpress.XtraReports.UserDesigner.DesignControlContainer designControlContainer2;
		private DevExpress.XtraReports.UserDesigner.ReportExplorerDockPanel reportExplorerDockPanel1;
		private DevExpress.XtraReports.UserDesigner.DesignControlContainer designControlContainer5;
		private DevExpress.XtraReports.UserDesigner.FieldListDockPanel fieldListDockPanel;
		private DevExpress.XtraReports.UserDesigner.DesignControlContainer designControlContainer6;
		private DevExpress.XtraReports.UserDesigner.PropertyGridDockPanel propertyGridDockPanel;
		private DevExpress.XtraReports.UserDesigner.DesignControlContainer designControlContainer1;
		private DevExpress.XtraBars.BarButtonItem barButtonItemDelete;
		/// <summary>
		/// The design surface. Its Report property is the report that the save branches serialize
		/// with SaveLayout.
		/// </summary>
		private DevExpress.XtraReports.UserDesigner.XRDesignPanel ReportDesigner1;
		private DevExpress.XtraBars.BarButtonItem barButtonItem1;
		/// <summary>
		/// A DockPanel, not a manager. It is the tabbed root panel docked on the left and holds the
		/// six designer panels, and its ActiveChildChanged event drives the forced selection of the
		/// property grid.
		/// </summary>
		private DevExpress.XtraBars.Docking.DockPanel dockManager1;

		public ReportEditor2(Report rpt, ReportDataSet DataSource)
		{
			// Must run first, because ReportDesigner1 and every other control used below are
			// created inside it.
			InitializeComponent();
			// The custom handler must be attached to the designer panel before any report is
			// opened in it.
			this.ReportDesigner1.AddCommandHandler(new SaveCommandHandler2(this.ReportDesigner1));
			// Runs after InitializeComponent so the controls it works on already exist.
			Util.Localize(this);
			// The report is stored before the null check, and the exception message reads rpt.Name
			// and rpt.ReportKey, so rpt itself must not be null.
			myReport = rpt;
			// A report cannot be edited without sample data, so a null data set fails
			// construction. The report name and key are included in the exception message.
			if (DataSource == null)
				throw new ApplicationException(string.Concat(new string[] { "", rpt.Name, "", rpt.ReportKey, "" }));
			myReportDataSet = DataSource;
		}

		private void ReportEditorForm_Load(object sender, EventArgs e)
		{
            // The icon is assigned before the rights check, so it is set even when the form closes
            // straight away.
            this.Icon = global::GarroNex.Properties.Resources.ReportTemplate16icon;


            // A right below 3 on template reports closes the form before any report is loaded.
            // Close here still raises FormClosing with myCanClose false, so the unsaved-change
            // check runs against a report that was never loaded.
            if (AyaBizUtils.Right(AyaBizUtils.GlobalTemplateReportKeyName) < 3)
            {
                // The message is built by inserting the localized "Template Report" text into a
                // localized format string. The dialog result is not used.
                DialogResult test = MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("ModuleRightsErrorMessageFormatString_1"), Util._ControlText.GetLocalizedText("Template Report")));
                this.Close();
                return;
            }

            // Restores the window customization stored under the key "Report Editor", the same key
            // FormClosing saves under.
            GarroNex.Util.LoadFormCustomization("Report Editor", this, null, false);


			//Init fresh for a new report
			LoadReportIntoDesigner(false);
			// InitializeComponent creates this item disabled. It is enabled here only after the
			// report has been opened in the designer.
			this.commandBarItemTileVertical.Enabled = true;


		}


		/// <summary>
		/// Every close that did not come from the delete or save-and-exit branches goes through the
		/// PromptToSave logic. The window customization is saved only when the close is allowed to
		/// continue.
		/// </summary>
		private void ReportEditor_FormClosing(object sender, FormClosingEventArgs e)
		{
			//Check to see if there are unsaved changes and ask to save if neccessary
			if (!myCanClose)
			{
                // Cancel in the save prompt, or refusing to discard a record with broken rules,
                // keeps the form open.
                if (!MakeSureActionPermitted(RecordActionType.PromptToSave))
                {
                    e.Cancel = true;
                    return;
                }

            }

            //Save the form custimization so it appears the next time it's loaded.
			GarroNex.Util.SaveFormCustomization("Report Editor", (System.Windows.Forms.Form)this, null, false);

		}

		private void ReportDesigner1_ReportStateChanged(object sender, ReportStateEventArgs e)
		{
			// Tracks whether the designer holds edits. The save branches below skip writing the
			// layout when this is false.
			m_IsReportChanged = e.ReportState == ReportState.Changed;
			// Save follows the edit state, which is why barButtonItemSave is created disabled in
			// InitializeComponent.
			this.barButtonItemSave.Enabled = m_IsReportChanged;
		}


		/// <summary>
		/// Builds a new XtraReport on each call, binds the sample data, wires ReportDesignerSetup
		/// and opens the report in the designer. isNew is true only from Save As, and there it
		/// stops the multi-table branch from adding a second set of bands to a layout copied from
		/// the existing report.
		/// </summary>
		private void LoadReportIntoDesigner(bool isNew)
		{
			// Only the wait cursor is set here. This method does not restore it.
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
			// A stored template, or a new one that already carries content (as after Save As
			// copies it), is rebuilt from its saved layout. Only a new report with zero size
			// starts from an empty XtraReport.
			if (!myReport.IsNew || myReport.ReportSize != 0)
			{
				m_ActiveReport = new XtraReport();
				// The layout is read from the stream that the record's GetReportContent returns.
				m_ActiveReport.LoadLayout(myReport.GetReportContent());
			}
			else
			{
				m_ActiveReport = new DevExpress.XtraReports.UI.XtraReport();
			}

			// With a single table the report binds directly to it. With several tables the root
			// report is left unbound and the data goes to a DetailReportBand.
			if (myReportDataSet.Tables.Count == 1)
			{
				m_ActiveReport.DataSource = myReportDataSet;
				// With one table, that table's name becomes the report's DataMember, so the field
				// list lists its columns at the root.
				m_ActiveReport.DataMember = myReportDataSet.Tables[0].TableName;
			}
			else
			{
				//Add report header band and details band and detailsreport band with detail band to 
				//original report
				if (myReport.IsNew == true && isNew == false)
				{
				    int headerBand = m_ActiveReport.Bands.Add(new DevExpress.XtraReports.UI.ReportHeaderBand());
				    DevExpress.XtraReports.UI.DetailBand details = new DevExpress.XtraReports.UI.DetailBand();
				    // The outer detail band is zero height so the root report prints nothing per
				    // row and the nested detail report carries the content.
				    details.Height = 0;
				    int detailsBand = m_ActiveReport.Bands.Add(details);

				    // A nested detail report that gets its own data source below. Controls placed
				    // in its detail band repeat once per row of the bound table.
				    DevExpress.XtraReports.UI.DetailReportBand detailsReport = new DevExpress.XtraReports.UI.DetailReportBand();
				    int detailsReportBand = m_ActiveReport.Bands.Add(detailsReport);
				    // Gives the nested report a detail band so it has a place where the designer
				    // can add row content.
				    int detailBand = detailsReport.Bands.Add(new DevExpress.XtraReports.UI.DetailBand());

				    detailsReport.DataSource = myReportDataSet;
				    // The whole data set is the DataSource, but only the first table is its
				    // DataMember.
				    detailsReport.DataMember = myReportDataSet.Tables[0].TableName;
				}
                else
				{
					// The root data source is cleared so only the DetailReportBand is bound. If
					// the layout has no DetailReportBand, nothing is bound at all.
					m_ActiveReport.DataSource = null;
					// Only the first DetailReport band found in the loaded layout receives the
					// data set. Its DataMember is kept as saved in the layout.
					DevExpress.XtraReports.UI.DetailReportBand detailsReport = m_ActiveReport.Bands[BandKind.DetailReport] as DevExpress.XtraReports.UI.DetailReportBand;
					if (detailsReport != null)
						detailsReport.DataSource = myReportDataSet;
				}

			}

            // Scripts in the template are compiled against the business object libraries, so
            // scripts that use those types need these paths.
            m_ActiveReport.ScriptReferences = AyaBizUtils.GetBizObjectLibraryDllPaths();

            // The handler must be attached before OpenReport, because that call raises
            // DesignerLoaded.
            m_ActiveReport.DesignerLoaded += new DesignerLoadedEventHandler(ReportDesignerSetup);
            // Opening the report raises DesignerLoaded, which runs ReportDesignerSetup against the
            // new designer host.
            this.ReportDesigner1.OpenReport(m_ActiveReport);
            //Set the title bar
            this.Text = myReport.Name;

		}
		/// <summary>
		/// True once any save or delete reached the database during this session, so the caller
		/// knows to refresh its data.
		/// </summary>
		public bool ChangesMade
		{
			get { return m_SaveReport; }
		}

		/// <summary>
		/// Runs after the designer host exists, which is the earliest point its services can be
		/// queried. New, Open, Close and the wizard are hidden because this window edits only the
		/// one stored template.
		/// </summary>
		private void ReportDesignerSetup(object sender, DevExpress.XtraReports.UserDesigner.DesignerLoadedEventArgs e)
		{
			// The design panel is looked up through the host's services rather than through
			// ReportDesigner1, so the hidden commands apply to the report that was just opened.
			XRDesignPanel designPanel = e.DesignerHost.GetService(typeof(XRDesignPanel)) as XRDesignPanel;
			designPanel.SetCommandVisibility(ReportCommand.NewReportWizard, CommandVisibility.None);
			designPanel.SetCommandVisibility(ReportCommand.NewReport, CommandVisibility.None);
			designPanel.SetCommandVisibility(ReportCommand.OpenFile, CommandVisibility.None);
			designPanel.SetCommandVisibility(ReportCommand.Close, CommandVisibility.None);

			// With several tables the data source is fixed by the band setup in
			// LoadReportIntoDesigner, so adding another source is blocked.
			if (myReportDataSet.Tables.Count > 1)
			{
				designPanel.SetCommandVisibility(ReportCommand.AddNewDataSource, CommandVisibility.None);
			}

			// Hides the Parameters node of the field list. This runs each time a report is loaded.
			fieldListDockPanel.ShowParametersNode = false;

			// Toolboxitems must be removed from "Report Designer" panel.
			System.Drawing.Design.IToolboxService toolboxService = e.DesignerHost.GetService(typeof(System.Drawing.Design.IToolboxService)) as System.Drawing.Design.IToolboxService;
			// Items are collected first and removed afterwards, because removing from the toolbox
			// while enumerating GetToolboxItems would change the collection during the loop.
			List<System.Drawing.Design.ToolboxItem> removedItems = new List<System.Drawing.Design.ToolboxItem>();
			foreach (System.Drawing.Design.ToolboxItem item in toolboxService.GetToolboxItems())
			{
				// Each toolbox item is tested by its full type name. A matching item is only
				// recorded here and is removed after the loop.
				if (IsForceRemovedItem(item.TypeName))
				{
					removedItems.Add(item);
					continue;
				}
			}
			foreach (System.Drawing.Design.ToolboxItem item in removedItems)
				toolboxService.RemoveToolboxItem(item);
		}

		/// <summary>
		/// Matches by substring of the full type name, so any toolbox type whose name contains one
		/// of these fragments is removed, not only the exact control.
		/// </summary>
		private bool IsForceRemovedItem(string typeName)
		{
			// String.Contains compares ordinally and is case-sensitive, so each fragment must
			// match the casing in the type name. For example, any name containing ".Map", such as
			// a type in a namespace segment beginning with Map, is removed.
			if (typeName.Contains(".Ole"))
				return true;
			if (typeName.Contains(".CrossTab"))
				return true;
			if (typeName.Contains(".SubReport"))
				return true;
			if (typeName.Contains(".Controls.PageBreak"))
				return true;
			if (typeName.Contains(".Map"))
				return true;

			return false;
		}

		/// <summary>
		/// Drops these entries from the properties offered for a report when filtering. Each key is
		/// checked before removal, so a missing key is ignored.
		/// </summary>
		private void op_FilterNodeClick(object sender, FilterControlPropertiesEventArgs e)
		{
			// Controls other than an XtraReport keep all of their properties.
			XtraReport rep = e.Control as XtraReport;
			if (rep == null)
				return;
			if (e.Properties.Contains("pi_Parameters_Count"))
				e.Properties.Remove("pi_Parameters_Count");
			if (e.Properties.Contains("Application"))
				e.Properties.Remove("Application");
			if (e.Properties.Contains("Sample Data"))
				e.Properties.Remove("Sample Data");
			if (e.Properties.Contains("Account"))
				e.Properties.Remove("Account");
			if (e.Properties.Contains("MyMembershipProvider"))
				e.Properties.Remove("MyMembershipProvider");
		}


		private void MenuOrToolbarItemPopup(DockPanel window, DockPanel sourcePanel)
		{
			// Reaches into non-public members of the dock panel by reflection, so a library update
			// that renames WindowLayout, myActivePanelIndex or CreateAutoHideContainers makes this
			// throw. It sets the layout's active index to the source panel and rebuilds the
			// auto-hide containers so that panel is the one shown.
			DockLayout dockLayout = (DockLayout)window.GetType().GetProperty("WindowLayout", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(window, null);

			// The active index is the position of sourcePanel among window's controls. If
			// sourcePanel is not a direct child of window, IndexOf yields -1 and that value is
			// stored.
			dockLayout.GetType().GetField("myActivePanelIndex", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).SetValue(dockLayout, window.Controls.IndexOf(sourcePanel));
			dockLayout.GetType().GetMethod("CreateAutoHideContainers", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(dockLayout, null);
		}

		/// <summary>
		/// Uses SaveOnly, so the form stays open after saving and the result is not used.
		/// </summary>
		private void barButtonItemSave_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			//Save the report to the database.
			bool ok = this.MakeSureActionPermitted(RecordActionType.SaveOnly);
         }

		private void barButtonItemSaveAs_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			//If user has unsaved changes then ask them to confirm.
            if (!this.MakeSureActionPermitted(RecordActionType.PromptToSave))
                return;

			ReportDesignerSaveAsDialog saveAsDlg = new ReportDesignerSaveAsDialog();
            // The proposed name is the localized "Copy of" text, a space and the current name. For
            // a report named Sales with English text this gives "Copy of Sales".
            saveAsDlg.SelectedName = Util._ControlText.GetLocalizedText("Copy of") + " " + this.myReport.Name;
			// The copy keeps the original's ReportKey, which is passed to the dialog as well.
			saveAsDlg.ReportKey = myReport.ReportKey;
			DialogResult result = saveAsDlg.ShowDialog();
			//If user hits cancel then stop now.
			if (result == DialogResult.Cancel)
				return;

			// if the user hit ok.....

			//Keep a copy of this report
			Report saveReport = myReport;

			try
			{

				//Get a new report
				myReport = Report.NewItem();

                myReport.Name = saveAsDlg.SelectedName;
				myReport.ReportKey = saveReport.ReportKey;
				// Copying the nonzero size makes LoadReportIntoDesigner load the copied layout
				// instead of starting empty.
				myReport.ReportSize = saveReport.ReportSize;
				// The content is taken from the original record, not from the designer.
				// PromptToSave has already run, so designer edits were either saved into that
				// record or, if the user chose No, left out of the copy.
				myReport.SetReportContent(saveReport.GetReportContent());

				// Passing true binds the data set to the copied layout's existing DetailReport
				// band instead of adding new bands.
				this.LoadReportIntoDesigner(true);
                // Marks the copy as changed so Save is enabled and closing prompts. Without this
                // the unsaved copy could be closed without being asked.
                this.ReportDesigner1.ReportState = DevExpress.XtraReports.UserDesigner.ReportState.Changed;
			}
			catch (Exception ex)
			{
				// Shows the exception's message and source joined by a carriage return. The form
				// stays open.
				MessageBox.Show(ex.Message + "\r" + ex.Source);
			}
		}

		/// <summary>
		/// The result is not used. On a successful delete the form has already been closed inside
		/// MakeSureActionPermitted.
		/// </summary>
		private void barButtonItemDelete_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
            //Delete the report from the database
			this.MakeSureActionPermitted(RecordActionType.DeleteAndExit);
		}


        /// <summary>
        /// Central handler for delete, save and close. The return value means the caller may
        /// proceed: false on cancel, refusal or a failed delete.
        /// </summary>
        private bool MakeSureActionPermitted(RecordActionType action)
        {
            // The wait cursor covers the prompts and the database call, and every branch shares
            // it.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            switch (action)
            {
                // Deletes by the record's ID only after the user confirms. Answering anything
                // other than Yes returns false and leaves everything as it was.
                case RecordActionType.DeleteAndExit:
                    if (Util.PromptForDelete() == DialogResult.Yes)
                    {
                        try
                        {
                            // On a failed delete the error is shown and the form stays open, with
                            // myCanClose still false.
                            Report.DeleteItem(myReport.ID);
                        }
                        catch (Exception ex)
                        {
                            // The error is shown through the shared SQL error helper before
                            // returning false.
                            Util.ReportSQLError(ex);
                            return false;
                        }
                        // A delete counts as a change, so the caller also refreshes after it.
                        m_SaveReport = true;
                        // Must be set before Close, so FormClosing does not ask to save a report
                        // that no longer exists.
                        myCanClose = true;
                        Close();
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                // Saves the layout if there are changes, then closes. myCanClose is set before
                // each Close so FormClosing does not prompt again.
                case RecordActionType.SaveAndExit:
                    if (this.m_IsReportChanged)
                    {
                        MemoryStream ms = new MemoryStream();
                        // Serializes the designer's current report into memory and hands the
                        // stream to the record, which replaces its stored content.
                        ReportDesigner1.Report.SaveLayout(ms);
                        myReport.SetReportContent(ms);
                        // When the record is not savable, IsDirty decides between asking to
                        // discard and simply closing. A record that is neither savable nor dirty
                        // closes without a prompt.
                        if (myReport.IsSavable)
                        {
                            // The object returned by Save is not kept, because this branch closes
                            // the form straight afterwards.
                            BusinessBase tmp = myReport.Save();
                            this.ReportDesigner1.ReportState = DevExpress.XtraReports.UserDesigner.ReportState.Saved;
                            m_SaveReport = true;
                            this.myCanClose = true;
                            Close();
                            return true;
                        }
                        else if (myReport.IsDirty)
                        {
                            if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                            {
                                myCanClose = true;
                                Close();
                                return true;
                            }
                            else
                            {
                                return false; //don't save, user canceled
                            }
                        }
                    }
                    // Reached when the layout is unchanged, or when the record is neither savable
                    // nor dirty. In both cases the form closes without saving.
                    myCanClose = true;
                    Close();
                    return true;
                // Saves in place and keeps the form open.
                case RecordActionType.SaveOnly:
                    if (this.m_IsReportChanged)
                    {
                        MemoryStream ms = new MemoryStream();
                        ReportDesigner1.Report.SaveLayout(ms);
                        myReport.SetReportContent(ms);
                        if (myReport.IsSavable)
                        {
                            // Save returns a new instance, so the field is reassigned here.
                            // Otherwise later saves would work on the stale object.
                            this.myReport = (Report)this.myReport.Save();
                            this.ReportDesigner1.ReportState = DevExpress.XtraReports.UserDesigner.ReportState.Saved;
                            this.m_SaveReport = true;
                            return true;
                        }
                    }
                    // Returns true even when nothing was written, including when the record is not
                    // savable, so the caller cannot tell a skipped save from a successful one.
                    return true;
                case RecordActionType.PromptToSave:
                    // A record changed outside the designer, such as a new copy, also triggers the
                    // prompt even if the layout itself is unchanged.
                    if (this.m_IsReportChanged || this.myReport.IsDirty)
                    {
                        // The dialog returns Yes, No or Cancel, and each choice is handled below.
                        DialogResult choice = GarroNex.Util.PromptForSave();

                        if (choice == DialogResult.Cancel)
                            return false;

                        // Choosing No falls through to return true, so the changes are discarded
                        // and the action goes ahead.
                        if (choice == DialogResult.Yes)
                        {
                            //Save then return true
                            MemoryStream ms = new MemoryStream();
                            // Yes writes the current designer layout into the record before it is
                            // saved.
                            ReportDesigner1.Report.SaveLayout(ms);
                            myReport.SetReportContent(ms);
                            if (myReport.IsSavable)
                            {
                                BusinessBase tmp = myReport.Save();
                                this.ReportDesigner1.ReportState = DevExpress.XtraReports.UserDesigner.ReportState.Saved;
                                m_SaveReport = true;
                                return true;
                            }
                            else if (myReport.IsDirty)
                            {
                                // Yes here means the user accepts leaving without saving a record
                                // with broken rules.
                                if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                                    return true;
                                else
                                    return false; //don't save, user canceled
                            }
 
                        }
 
                    }
                    // Reached when nothing has changed, when the user chose No, or when the record
                    // is neither savable nor dirty.
                    return true;

                // SaveAndNew is not handled and falls into default, returning false.
                case RecordActionType.SaveAndNew:



                // Any action this switch does not handle is refused.
                default:
                    return false;
            }

        }


		private void dockManager1_ActiveChildChanged(object sender, DevExpress.XtraBars.Docking.DockPanelEventArgs e)
		{
			// Runs at most twice: the counter stops it after two forced selections, and
			// ignoreSelect blocks the ActiveChildChanged raised by setting ActiveChild inside this
			// handler. Each of the first two activations is redirected to the property grid.
			if (ignoreSelect || initialVisiblePanelCount >= 2)
				return;

			// Must be set before ActiveChild is assigned, since that assignment raises this same
			// event again.
			ignoreSelect = true;
			dockManager1.ActiveChild = propertyGridDockPanel;
			// Called after ActiveChild has been assigned, so the reflection helper rebuilds the
			// auto-hide containers around the property grid.
			MenuOrToolbarItemPopup(dockManager1, propertyGridDockPanel);
			initialVisiblePanelCount++;
			ignoreSelect = false;
		}

		protected override void Dispose(bool disposing)
		{
			// Only the components container is disposed here. The remaining controls are disposed
			// by base.Dispose through the form's control tree.
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// Generated layout code. Captions, hints and texts are left empty here, and the
		/// constructor calls Util.Localize right after this method. Bar item Ids run up to 76 with
		/// MaxItemId at 77, one past the highest, so an added item takes Id 77 and MaxItemId must
		/// rise to match. The six design panels are children of dockManager1 with
		/// propertyGridDockPanel as its initial ActiveChild.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ReportEditor2));
			this.xrDesignBarManager1 = new DevExpress.XtraReports.UserDesigner.XRDesignBarManager();
			this.designBar1 = new DevExpress.XtraReports.UserDesigner.DesignBar();
			this.barSubItemFile = new DevExpress.XtraBars.BarSubItem();
			this.commandBarItemNewReport = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemNewReportWizard = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemOpenFile = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.barButtonItemSave = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.barButtonItemSaveAs = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemClose = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.barButtonItemDelete = new DevExpress.XtraBars.BarButtonItem();
			this.commandBarItemExit = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.barSubItemEdit = new DevExpress.XtraBars.BarSubItem();
			this.commandBarItemUndo = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemRedo = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemCut = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemCopy = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemPaste = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemDelete = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemSelectAll = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.barSubItemView = new DevExpress.XtraBars.BarSubItem();
			this.barReportTabButtonsListItem1 = new DevExpress.XtraReports.UserDesigner.BarReportTabButtonsListItem();
			this.barSubItemToolbars = new DevExpress.XtraBars.BarSubItem();
			this.xrBarToolbarsListItem1 = new DevExpress.XtraReports.UserDesigner.XRBarToolbarsListItem();
			this.barSubItemDockPanels = new DevExpress.XtraBars.BarSubItem();
			this.barDockPanelsListItem1 = new DevExpress.XtraReports.UserDesigner.BarDockPanelsListItem();
			this.barSubItemFormat = new DevExpress.XtraBars.BarSubItem();
			this.commandColorBarItemForeColor = new DevExpress.XtraReports.UserDesigner.CommandColorBarItem();
			this.commandColorBarItemBackColor = new DevExpress.XtraReports.UserDesigner.CommandColorBarItem();
			this.barSubItemFont = new DevExpress.XtraBars.BarSubItem();
			this.commandBarItemFontBold = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemFontItalic = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemFontUnderline = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.barSubItemJustify = new DevExpress.XtraBars.BarSubItem();
			this.commandBarItemJustifyLeft = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemJustifyCenter = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemJustifyRight = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemJustifyJustify = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.barSubItemAlign = new DevExpress.XtraBars.BarSubItem();
			this.commandBarItemAlignLeft = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemAlignVerticalCenters = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemAlignRight = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemAlignTop = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemAlignHorizontalCenters = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemAlignBottom = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemAlignToGrid = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.barSubItemMakeSameSize = new DevExpress.XtraBars.BarSubItem();
			this.commandBarItemSizeToControlWidth = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemSizeToGrid = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemSizeToControlHeight = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemSizeToControl = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.barSubItemHorizontalSpacing = new DevExpress.XtraBars.BarSubItem();
			this.commandBarItemHorizSpaceMakeEqual = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemHorizSpaceIncrease = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemHorizSpaceDecrease = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemHorizSpaceConcatenate = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.barSubItemVerticalSpacing = new DevExpress.XtraBars.BarSubItem();
			this.commandBarItemVertSpaceMakeEqual = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemVertSpaceIncrease = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemVertSpaceDecrease = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemVertSpaceConcatenate = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.barSubItemCenterInForm = new DevExpress.XtraBars.BarSubItem();
			this.commandBarItemCenterHorizontally = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemCenterVertically = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.barSubItemOrder = new DevExpress.XtraBars.BarSubItem();
			this.commandBarItemBringToFront = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemSendToBack = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.barSubItemWindow = new DevExpress.XtraBars.BarSubItem();
			this.commandBarCheckItemTabbedInterface = new DevExpress.XtraReports.UserDesigner.CommandBarCheckItem();
			this.commandBarItemCascade = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemTileHorizontal = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.commandBarItemTileVertical = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.barMdiChildrenListItem1 = new DevExpress.XtraBars.BarMdiChildrenListItem();
			this.designBar2 = new DevExpress.XtraReports.UserDesigner.DesignBar();
			this.designBar3 = new DevExpress.XtraReports.UserDesigner.DesignBar();
			this.barEditItemFontName = new DevExpress.XtraBars.BarEditItem();
			this.recentlyUsedItemsComboBox1 = new DevExpress.XtraReports.UserDesigner.RecentlyUsedItemsComboBox();
			this.barEditItemFontSize = new DevExpress.XtraBars.BarEditItem();
			this.designRepositoryItemComboBox1 = new DevExpress.XtraReports.UserDesigner.DesignRepositoryItemComboBox();
			this.designBar4 = new DevExpress.XtraReports.UserDesigner.DesignBar();
			this.designBar5 = new DevExpress.XtraReports.UserDesigner.DesignBar();
			this.barStaticItemHint = new DevExpress.XtraBars.BarStaticItem();
			this.bar1 = new DevExpress.XtraBars.Bar();
			this.commandBarItemZoomOut = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.xrZoomBarEditItem1 = new DevExpress.XtraReports.UserDesigner.XRZoomBarEditItem();
			this.designRepositoryItemComboBox2 = new DevExpress.XtraReports.UserDesigner.DesignRepositoryItemComboBox();
			this.commandBarItemZoomIn = new DevExpress.XtraReports.UserDesigner.CommandBarItem();
			this.barDockControlTop = new DevExpress.XtraBars.BarDockControl();
			this.barDockControlBottom = new DevExpress.XtraBars.BarDockControl();
			this.barDockControlLeft = new DevExpress.XtraBars.BarDockControl();
			this.barDockControlRight = new DevExpress.XtraBars.BarDockControl();
			this.xrDesignDockManager1 = new DevExpress.XtraReports.UserDesigner.XRDesignDockManager();
			this.dockManager1 = new DevExpress.XtraBars.Docking.DockPanel();
			this.propertyGridDockPanel = new DevExpress.XtraReports.UserDesigner.PropertyGridDockPanel();
			this.designControlContainer1 = new DevExpress.XtraReports.UserDesigner.DesignControlContainer();
			this.ReportDesigner1 = new DevExpress.XtraReports.UserDesigner.XRDesignPanel();
			this.toolBoxDockPanel = new DevExpress.XtraReports.UserDesigner.ToolBoxDockPanel();
			this.designControlContainer2 = new DevExpress.XtraReports.UserDesigner.DesignControlContainer();
			this.errorListDockPanel1 = new DevExpress.XtraReports.UserDesigner.ErrorListDockPanel();
			this.designControlContainer3 = new DevExpress.XtraReports.UserDesigner.DesignControlContainer();
			this.groupAndSortDockPanel1 = new DevExpress.XtraReports.UserDesigner.GroupAndSortDockPanel();
			this.designControlContainer4 = new DevExpress.XtraReports.UserDesigner.DesignControlContainer();
			this.reportExplorerDockPanel1 = new DevExpress.XtraReports.UserDesigner.ReportExplorerDockPanel();
			this.designControlContainer5 = new DevExpress.XtraReports.UserDesigner.DesignControlContainer();
			this.fieldListDockPanel = new DevExpress.XtraReports.UserDesigner.FieldListDockPanel();
			this.designControlContainer6 = new DevExpress.XtraReports.UserDesigner.DesignControlContainer();
			this.barButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
			((System.ComponentModel.ISupportInitialize)(this.xrDesignBarManager1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.recentlyUsedItemsComboBox1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.designRepositoryItemComboBox1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.designRepositoryItemComboBox2)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.xrDesignDockManager1)).BeginInit();
			this.dockManager1.SuspendLayout();
			this.propertyGridDockPanel.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ReportDesigner1)).BeginInit();
			this.toolBoxDockPanel.SuspendLayout();
			this.errorListDockPanel1.SuspendLayout();
			this.groupAndSortDockPanel1.SuspendLayout();
			this.reportExplorerDockPanel1.SuspendLayout();
			this.fieldListDockPanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// xrDesignBarManager1
			// 
			this.xrDesignBarManager1.Bars.AddRange(new DevExpress.XtraBars.Bar[] {
            this.designBar1,
            this.designBar2,
            this.designBar3,
            this.designBar4,
            this.designBar5,
            this.bar1});
			this.xrDesignBarManager1.DockControls.Add(this.barDockControlTop);
			this.xrDesignBarManager1.DockControls.Add(this.barDockControlBottom);
			this.xrDesignBarManager1.DockControls.Add(this.barDockControlLeft);
			this.xrDesignBarManager1.DockControls.Add(this.barDockControlRight);
			this.xrDesignBarManager1.DockManager = this.xrDesignDockManager1;
			this.xrDesignBarManager1.FontNameBox = this.recentlyUsedItemsComboBox1;
			this.xrDesignBarManager1.FontNameEdit = this.barEditItemFontName;
			this.xrDesignBarManager1.FontSizeBox = this.designRepositoryItemComboBox1;
			this.xrDesignBarManager1.FontSizeEdit = this.barEditItemFontSize;
			this.xrDesignBarManager1.Form = this;
			this.xrDesignBarManager1.FormattingToolbar = this.designBar3;
			this.xrDesignBarManager1.HintStaticItem = this.barStaticItemHint;
			this.xrDesignBarManager1.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("xrDesignBarManager1.ImageStream")));
			this.xrDesignBarManager1.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barEditItemFontName,
            this.barEditItemFontSize,
            this.commandBarItemFontBold,
            this.commandBarItemFontItalic,
            this.commandBarItemFontUnderline,
            this.commandColorBarItemForeColor,
            this.commandColorBarItemBackColor,
            this.commandBarItemJustifyLeft,
            this.commandBarItemJustifyCenter,
            this.commandBarItemJustifyRight,
            this.commandBarItemJustifyJustify,
            this.commandBarItemAlignToGrid,
            this.commandBarItemAlignLeft,
            this.commandBarItemAlignVerticalCenters,
            this.commandBarItemAlignRight,
            this.commandBarItemAlignTop,
            this.commandBarItemAlignHorizontalCenters,
            this.commandBarItemAlignBottom,
            this.commandBarItemSizeToControlWidth,
            this.commandBarItemSizeToGrid,
            this.commandBarItemSizeToControlHeight,
            this.commandBarItemSizeToControl,
            this.commandBarItemHorizSpaceMakeEqual,
            this.commandBarItemHorizSpaceIncrease,
            this.commandBarItemHorizSpaceDecrease,
            this.commandBarItemHorizSpaceConcatenate,
            this.commandBarItemVertSpaceMakeEqual,
            this.commandBarItemVertSpaceIncrease,
            this.commandBarItemVertSpaceDecrease,
            this.commandBarItemVertSpaceConcatenate,
            this.commandBarItemCenterHorizontally,
            this.commandBarItemCenterVertically,
            this.commandBarItemBringToFront,
            this.commandBarItemSendToBack,
            this.commandBarItemNewReport,
            this.commandBarItemOpenFile,
            this.barButtonItemSave,
            this.commandBarItemCut,
            this.commandBarItemCopy,
            this.commandBarItemPaste,
            this.commandBarItemUndo,
            this.commandBarItemRedo,
            this.barStaticItemHint,
            this.barSubItemFile,
            this.barSubItemEdit,
            this.barSubItemView,
            this.barReportTabButtonsListItem1,
            this.barSubItemToolbars,
            this.xrBarToolbarsListItem1,
            this.barSubItemDockPanels,
            this.barDockPanelsListItem1,
            this.barSubItemFormat,
            this.barSubItemFont,
            this.barSubItemJustify,
            this.barSubItemAlign,
            this.barSubItemMakeSameSize,
            this.barSubItemHorizontalSpacing,
            this.barSubItemVerticalSpacing,
            this.barSubItemCenterInForm,
            this.barSubItemOrder,
            this.commandBarItemNewReportWizard,
            this.barButtonItemSaveAs,
            this.commandBarItemExit,
            this.commandBarItemDelete,
            this.commandBarItemSelectAll,
            this.barSubItemWindow,
            this.commandBarCheckItemTabbedInterface,
            this.commandBarItemCascade,
            this.commandBarItemTileHorizontal,
            this.commandBarItemTileVertical,
            this.barMdiChildrenListItem1,
            this.commandBarItemClose,
            this.commandBarItemZoomOut,
            this.xrZoomBarEditItem1,
            this.commandBarItemZoomIn,
            this.barButtonItemDelete,
            this.barButtonItem1});
			this.xrDesignBarManager1.LayoutToolbar = this.designBar4;
			this.xrDesignBarManager1.MainMenu = this.designBar1;
			this.xrDesignBarManager1.MaxItemId = 77;
			this.xrDesignBarManager1.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.recentlyUsedItemsComboBox1,
            this.designRepositoryItemComboBox1,
            this.designRepositoryItemComboBox2});
			this.xrDesignBarManager1.StatusBar = this.designBar5;
			this.xrDesignBarManager1.Toolbar = this.designBar2;
			this.xrDesignBarManager1.TransparentEditors = true;
			this.xrDesignBarManager1.Updates.AddRange(new string[] {
            ""});
			this.xrDesignBarManager1.XRDesignPanel = this.ReportDesigner1;
			this.xrDesignBarManager1.ZoomItem = this.xrZoomBarEditItem1;
			// 
			// designBar1
			// 
			this.designBar1.BarName = "";
			this.designBar1.DockCol = 0;
			this.designBar1.DockRow = 0;
			this.designBar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top;
			this.designBar1.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemFile),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemEdit),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemView),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemFormat),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemWindow)});
			this.designBar1.OptionsBar.MultiLine = true;
			this.designBar1.OptionsBar.UseWholeRow = true;
			this.designBar1.Text = "";
			// 
			// barSubItemFile
			// 
			this.barSubItemFile.Caption = "";
			this.barSubItemFile.Id = 43;
			this.barSubItemFile.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemNewReport),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemNewReportWizard),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemOpenFile),
            new DevExpress.XtraBars.LinkPersistInfo(this.barButtonItemSave, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.barButtonItemSaveAs),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemClose),
            new DevExpress.XtraBars.LinkPersistInfo(this.barButtonItemDelete, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemExit)});
			this.barSubItemFile.Name = "barSubItemFile";
			// 
			// commandBarItemNewReport
			// 
			this.commandBarItemNewReport.Caption = "";
			this.commandBarItemNewReport.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.NewReport;
			this.commandBarItemNewReport.Hint = "";
			this.commandBarItemNewReport.Id = 34;
			this.commandBarItemNewReport.ImageIndex = 9;
			this.commandBarItemNewReport.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.N));
			this.commandBarItemNewReport.Name = "commandBarItemNewReport";
			// 
			// commandBarItemNewReportWizard
			// 
			this.commandBarItemNewReportWizard.Caption = "";
			this.commandBarItemNewReportWizard.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.NewReportWizard;
			this.commandBarItemNewReportWizard.Glyph = ((System.Drawing.Image)(resources.GetObject("commandBarItemNewReportWizard.Glyph")));
			this.commandBarItemNewReportWizard.Hint = "";
			this.commandBarItemNewReportWizard.Id = 60;
			this.commandBarItemNewReportWizard.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.W));
			this.commandBarItemNewReportWizard.Name = "commandBarItemNewReportWizard";
			// 
			// commandBarItemOpenFile
			// 
			this.commandBarItemOpenFile.Caption = "";
			this.commandBarItemOpenFile.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.OpenFile;
			this.commandBarItemOpenFile.Hint = "";
			this.commandBarItemOpenFile.Id = 35;
			this.commandBarItemOpenFile.ImageIndex = 10;
			this.commandBarItemOpenFile.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.O));
			this.commandBarItemOpenFile.Name = "commandBarItemOpenFile";
			// 
			// barButtonItemSave
			// 
			this.barButtonItemSave.Caption = "";
			this.barButtonItemSave.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.SaveFile;
			this.barButtonItemSave.Enabled = false;
			this.barButtonItemSave.Hint = "";
			this.barButtonItemSave.Id = 36;
			this.barButtonItemSave.ImageIndex = 11;
			this.barButtonItemSave.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.S));
			this.barButtonItemSave.Name = "barButtonItemSave";
			this.barButtonItemSave.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemSave_ItemClick);
			// 
			// barButtonItemSaveAs
			// 
			this.barButtonItemSaveAs.Caption = "";
			this.barButtonItemSaveAs.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.SaveFileAs;
			this.barButtonItemSaveAs.Enabled = false;
			this.barButtonItemSaveAs.Hint = "";
			this.barButtonItemSaveAs.Id = 61;
			this.barButtonItemSaveAs.Name = "barButtonItemSaveAs";
			this.barButtonItemSaveAs.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemSaveAs_ItemClick);
			// 
			// commandBarItemClose
			// 
			this.commandBarItemClose.Caption = "";
			this.commandBarItemClose.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.Close;
			this.commandBarItemClose.Enabled = false;
			this.commandBarItemClose.Hint = "";
			this.commandBarItemClose.Id = 71;
			this.commandBarItemClose.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F4));
			this.commandBarItemClose.Name = "commandBarItemClose";
			// 
			// barButtonItemDelete
			// 
			this.barButtonItemDelete.Caption = "";
			this.barButtonItemDelete.Glyph = global::GarroNex.Properties.Resources.Delete16;
			this.barButtonItemDelete.Id = 75;
			this.barButtonItemDelete.Name = "barButtonItemDelete";
			this.barButtonItemDelete.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemDelete_ItemClick);
			// 
			// commandBarItemExit
			// 
			this.commandBarItemExit.Caption = "";
			this.commandBarItemExit.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.Exit;
			this.commandBarItemExit.Hint = "";
			this.commandBarItemExit.Id = 62;
			this.commandBarItemExit.Name = "commandBarItemExit";
			// 
			// barSubItemEdit
			// 
			this.barSubItemEdit.Caption = "";
			this.barSubItemEdit.Id = 44;
			this.barSubItemEdit.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemUndo, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemRedo),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCut, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCopy),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemPaste),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemDelete),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSelectAll, true)});
			this.barSubItemEdit.Name = "barSubItemEdit";
			// 
			// commandBarItemUndo
			// 
			this.commandBarItemUndo.Caption = "";
			this.commandBarItemUndo.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.Undo;
			this.commandBarItemUndo.Enabled = false;
			this.commandBarItemUndo.Hint = "";
			this.commandBarItemUndo.Id = 40;
			this.commandBarItemUndo.ImageIndex = 15;
			this.commandBarItemUndo.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Z));
			this.commandBarItemUndo.Name = "commandBarItemUndo";
			// 
			// commandBarItemRedo
			// 
			this.commandBarItemRedo.Caption = "";
			this.commandBarItemRedo.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.Redo;
			this.commandBarItemRedo.Enabled = false;
			this.commandBarItemRedo.Hint = "";
			this.commandBarItemRedo.Id = 41;
			this.commandBarItemRedo.ImageIndex = 16;
			this.commandBarItemRedo.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Y));
			this.commandBarItemRedo.Name = "commandBarItemRedo";
			// 
			// commandBarItemCut
			// 
			this.commandBarItemCut.Caption = "";
			this.commandBarItemCut.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.Cut;
			this.commandBarItemCut.Enabled = false;
			this.commandBarItemCut.Hint = "";
			this.commandBarItemCut.Id = 37;
			this.commandBarItemCut.ImageIndex = 12;
			this.commandBarItemCut.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.X));
			this.commandBarItemCut.Name = "commandBarItemCut";
			// 
			// commandBarItemCopy
			// 
			this.commandBarItemCopy.Caption = "";
			this.commandBarItemCopy.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.Copy;
			this.commandBarItemCopy.Enabled = false;
			this.commandBarItemCopy.Hint = "";
			this.commandBarItemCopy.Id = 38;
			this.commandBarItemCopy.ImageIndex = 13;
			this.commandBarItemCopy.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.C));
			this.commandBarItemCopy.Name = "commandBarItemCopy";
			// 
			// commandBarItemPaste
			// 
			this.commandBarItemPaste.Caption = "";
			this.commandBarItemPaste.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.Paste;
			this.commandBarItemPaste.Enabled = false;
			this.commandBarItemPaste.Hint = "";
			this.commandBarItemPaste.Id = 39;
			this.commandBarItemPaste.ImageIndex = 14;
			this.commandBarItemPaste.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.V));
			this.commandBarItemPaste.Name = "commandBarItemPaste";
			// 
			// commandBarItemDelete
			// 
			this.commandBarItemDelete.Caption = "";
			this.commandBarItemDelete.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.Delete;
			this.commandBarItemDelete.Enabled = false;
			this.commandBarItemDelete.Hint = "";
			this.commandBarItemDelete.Id = 63;
			this.commandBarItemDelete.Name = "commandBarItemDelete";
			// 
			// commandBarItemSelectAll
			// 
			this.commandBarItemSelectAll.Caption = "";
			this.commandBarItemSelectAll.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.SelectAll;
			this.commandBarItemSelectAll.Enabled = false;
			this.commandBarItemSelectAll.Hint = "";
			this.commandBarItemSelectAll.Id = 64;
			this.commandBarItemSelectAll.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.A));
			this.commandBarItemSelectAll.Name = "commandBarItemSelectAll";
			// 
			// barSubItemView
			// 
			this.barSubItemView.Caption = "";
			this.barSubItemView.Id = 45;
			this.barSubItemView.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barReportTabButtonsListItem1),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemToolbars, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemDockPanels, true)});
			this.barSubItemView.Name = "barSubItemView";
			// 
			// barReportTabButtonsListItem1
			// 
			this.barReportTabButtonsListItem1.Caption = "";
			this.barReportTabButtonsListItem1.Id = 46;
			this.barReportTabButtonsListItem1.Name = "barReportTabButtonsListItem1";
			// 
			// barSubItemToolbars
			// 
			this.barSubItemToolbars.Caption = "";
			this.barSubItemToolbars.Id = 47;
			this.barSubItemToolbars.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.xrBarToolbarsListItem1)});
			this.barSubItemToolbars.Name = "barSubItemToolbars";
			// 
			// xrBarToolbarsListItem1
			// 
			this.xrBarToolbarsListItem1.Caption = "";
			this.xrBarToolbarsListItem1.Id = 48;
			this.xrBarToolbarsListItem1.Name = "xrBarToolbarsListItem1";
			// 
			// barSubItemDockPanels
			// 
			this.barSubItemDockPanels.Caption = "";
			this.barSubItemDockPanels.Id = 49;
			this.barSubItemDockPanels.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barDockPanelsListItem1)});
			this.barSubItemDockPanels.Name = "barSubItemDockPanels";
			// 
			// barDockPanelsListItem1
			// 
			this.barDockPanelsListItem1.Caption = "";
			this.barDockPanelsListItem1.Id = 50;
			this.barDockPanelsListItem1.Name = "barDockPanelsListItem1";
			this.barDockPanelsListItem1.ShowCustomizationItem = false;
			this.barDockPanelsListItem1.ShowDockPanels = true;
			this.barDockPanelsListItem1.ShowToolbars = false;
			// 
			// barSubItemFormat
			// 
			this.barSubItemFormat.Caption = "";
			this.barSubItemFormat.Id = 51;
			this.barSubItemFormat.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandColorBarItemForeColor),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandColorBarItemBackColor),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemFont, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemJustify),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemAlign, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemMakeSameSize),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemHorizontalSpacing, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemVerticalSpacing),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemCenterInForm, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItemOrder, true)});
			this.barSubItemFormat.Name = "barSubItemFormat";
			// 
			// commandColorBarItemForeColor
			// 
			this.commandColorBarItemForeColor.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown;
			this.commandColorBarItemForeColor.Caption = "";
			this.commandColorBarItemForeColor.CloseSubMenuOnClick = false;
			this.commandColorBarItemForeColor.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.ForeColor;
			this.commandColorBarItemForeColor.Enabled = false;
			this.commandColorBarItemForeColor.Glyph = ((System.Drawing.Image)(resources.GetObject("commandColorBarItemForeColor.Glyph")));
			this.commandColorBarItemForeColor.Hint = "";
			this.commandColorBarItemForeColor.Id = 5;
			this.commandColorBarItemForeColor.Name = "commandColorBarItemForeColor";
			// 
			// commandColorBarItemBackColor
			// 
			this.commandColorBarItemBackColor.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown;
			this.commandColorBarItemBackColor.Caption = "";
			this.commandColorBarItemBackColor.CloseSubMenuOnClick = false;
			this.commandColorBarItemBackColor.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.BackColor;
			this.commandColorBarItemBackColor.Enabled = false;
			this.commandColorBarItemBackColor.Glyph = ((System.Drawing.Image)(resources.GetObject("commandColorBarItemBackColor.Glyph")));
			this.commandColorBarItemBackColor.Hint = "";
			this.commandColorBarItemBackColor.Id = 6;
			this.commandColorBarItemBackColor.Name = "commandColorBarItemBackColor";
			// 
			// barSubItemFont
			// 
			this.barSubItemFont.Caption = "";
			this.barSubItemFont.Id = 52;
			this.barSubItemFont.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemFontBold, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemFontItalic),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemFontUnderline)});
			this.barSubItemFont.Name = "barSubItemFont";
			// 
			// commandBarItemFontBold
			// 
			this.commandBarItemFontBold.Caption = "";
			this.commandBarItemFontBold.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.FontBold;
			this.commandBarItemFontBold.Enabled = false;
			this.commandBarItemFontBold.Hint = "";
			this.commandBarItemFontBold.Id = 2;
			this.commandBarItemFontBold.ImageIndex = 0;
			this.commandBarItemFontBold.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.B));
			this.commandBarItemFontBold.Name = "commandBarItemFontBold";
			// 
			// commandBarItemFontItalic
			// 
			this.commandBarItemFontItalic.Caption = "";
			this.commandBarItemFontItalic.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.FontItalic;
			this.commandBarItemFontItalic.Enabled = false;
			this.commandBarItemFontItalic.Hint = "";
			this.commandBarItemFontItalic.Id = 3;
			this.commandBarItemFontItalic.ImageIndex = 1;
			this.commandBarItemFontItalic.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.I));
			this.commandBarItemFontItalic.Name = "commandBarItemFontItalic";
			// 
			// commandBarItemFontUnderline
			// 
			this.commandBarItemFontUnderline.Caption = "";
			this.commandBarItemFontUnderline.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.FontUnderline;
			this.commandBarItemFontUnderline.Enabled = false;
			this.commandBarItemFontUnderline.Hint = "";
			this.commandBarItemFontUnderline.Id = 4;
			this.commandBarItemFontUnderline.ImageIndex = 2;
			this.commandBarItemFontUnderline.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.U));
			this.commandBarItemFontUnderline.Name = "commandBarItemFontUnderline";
			// 
			// barSubItemJustify
			// 
			this.barSubItemJustify.Caption = "";
			this.barSubItemJustify.Id = 53;
			this.barSubItemJustify.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemJustifyLeft, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemJustifyCenter),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemJustifyRight),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemJustifyJustify)});
			this.barSubItemJustify.Name = "barSubItemJustify";
			// 
			// commandBarItemJustifyLeft
			// 
			this.commandBarItemJustifyLeft.Caption = "";
			this.commandBarItemJustifyLeft.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.JustifyLeft;
			this.commandBarItemJustifyLeft.Enabled = false;
			this.commandBarItemJustifyLeft.Hint = "";
			this.commandBarItemJustifyLeft.Id = 7;
			this.commandBarItemJustifyLeft.ImageIndex = 5;
			this.commandBarItemJustifyLeft.Name = "commandBarItemJustifyLeft";
			// 
			// commandBarItemJustifyCenter
			// 
			this.commandBarItemJustifyCenter.Caption = "";
			this.commandBarItemJustifyCenter.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.JustifyCenter;
			this.commandBarItemJustifyCenter.Enabled = false;
			this.commandBarItemJustifyCenter.Hint = "";
			this.commandBarItemJustifyCenter.Id = 8;
			this.commandBarItemJustifyCenter.ImageIndex = 6;
			this.commandBarItemJustifyCenter.Name = "commandBarItemJustifyCenter";
			// 
			// commandBarItemJustifyRight
			// 
			this.commandBarItemJustifyRight.Caption = "";
			this.commandBarItemJustifyRight.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.JustifyRight;
			this.commandBarItemJustifyRight.Enabled = false;
			this.commandBarItemJustifyRight.Hint = "";
			this.commandBarItemJustifyRight.Id = 9;
			this.commandBarItemJustifyRight.ImageIndex = 7;
			this.commandBarItemJustifyRight.Name = "commandBarItemJustifyRight";
			// 
			// commandBarItemJustifyJustify
			// 
			this.commandBarItemJustifyJustify.Caption = "";
			this.commandBarItemJustifyJustify.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.JustifyJustify;
			this.commandBarItemJustifyJustify.Enabled = false;
			this.commandBarItemJustifyJustify.Hint = "";
			this.commandBarItemJustifyJustify.Id = 10;
			this.commandBarItemJustifyJustify.ImageIndex = 8;
			this.commandBarItemJustifyJustify.Name = "commandBarItemJustifyJustify";
			// 
			// barSubItemAlign
			// 
			this.barSubItemAlign.Caption = "";
			this.barSubItemAlign.Id = 54;
			this.barSubItemAlign.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignLeft, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignVerticalCenters),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignRight),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignTop, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignHorizontalCenters),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignBottom),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignToGrid, true)});
			this.barSubItemAlign.Name = "barSubItemAlign";
			// 
			// commandBarItemAlignLeft
			// 
			this.commandBarItemAlignLeft.Caption = "";
			this.commandBarItemAlignLeft.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.AlignLeft;
			this.commandBarItemAlignLeft.Enabled = false;
			this.commandBarItemAlignLeft.Hint = "";
			this.commandBarItemAlignLeft.Id = 12;
			this.commandBarItemAlignLeft.ImageIndex = 18;
			this.commandBarItemAlignLeft.Name = "commandBarItemAlignLeft";
			// 
			// commandBarItemAlignVerticalCenters
			// 
			this.commandBarItemAlignVerticalCenters.Caption = "";
			this.commandBarItemAlignVerticalCenters.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.AlignVerticalCenters;
			this.commandBarItemAlignVerticalCenters.Enabled = false;
			this.commandBarItemAlignVerticalCenters.Hint = "";
			this.commandBarItemAlignVerticalCenters.Id = 13;
			this.commandBarItemAlignVerticalCenters.ImageIndex = 19;
			this.commandBarItemAlignVerticalCenters.Name = "commandBarItemAlignVerticalCenters";
			// 
			// commandBarItemAlignRight
			// 
			this.commandBarItemAlignRight.Caption = "";
			this.commandBarItemAlignRight.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.AlignRight;
			this.commandBarItemAlignRight.Enabled = false;
			this.commandBarItemAlignRight.Hint = "";
			this.commandBarItemAlignRight.Id = 14;
			this.commandBarItemAlignRight.ImageIndex = 20;
			this.commandBarItemAlignRight.Name = "commandBarItemAlignRight";
			// 
			// commandBarItemAlignTop
			// 
			this.commandBarItemAlignTop.Caption = "";
			this.commandBarItemAlignTop.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.AlignTop;
			this.commandBarItemAlignTop.Enabled = false;
			this.commandBarItemAlignTop.Hint = "";
			this.commandBarItemAlignTop.Id = 15;
			this.commandBarItemAlignTop.ImageIndex = 21;
			this.commandBarItemAlignTop.Name = "commandBarItemAlignTop";
			// 
			// commandBarItemAlignHorizontalCenters
			// 
			this.commandBarItemAlignHorizontalCenters.Caption = "";
			this.commandBarItemAlignHorizontalCenters.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.AlignHorizontalCenters;
			this.commandBarItemAlignHorizontalCenters.Enabled = false;
			this.commandBarItemAlignHorizontalCenters.Hint = "";
			this.commandBarItemAlignHorizontalCenters.Id = 16;
			this.commandBarItemAlignHorizontalCenters.ImageIndex = 22;
			this.commandBarItemAlignHorizontalCenters.Name = "commandBarItemAlignHorizontalCenters";
			// 
			// commandBarItemAlignBottom
			// 
			this.commandBarItemAlignBottom.Caption = "";
			this.commandBarItemAlignBottom.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.AlignBottom;
			this.commandBarItemAlignBottom.Enabled = false;
			this.commandBarItemAlignBottom.Hint = "";
			this.commandBarItemAlignBottom.Id = 17;
			this.commandBarItemAlignBottom.ImageIndex = 23;
			this.commandBarItemAlignBottom.Name = "commandBarItemAlignBottom";
			// 
			// commandBarItemAlignToGrid
			// 
			this.commandBarItemAlignToGrid.Caption = "";
			this.commandBarItemAlignToGrid.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.AlignToGrid;
			this.commandBarItemAlignToGrid.Enabled = false;
			this.commandBarItemAlignToGrid.Hint = "";
			this.commandBarItemAlignToGrid.Id = 11;
			this.commandBarItemAlignToGrid.ImageIndex = 17;
			this.commandBarItemAlignToGrid.Name = "commandBarItemAlignToGrid";
			// 
			// barSubItemMakeSameSize
			// 
			this.barSubItemMakeSameSize.Caption = "";
			this.barSubItemMakeSameSize.Id = 55;
			this.barSubItemMakeSameSize.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSizeToControlWidth, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSizeToGrid),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSizeToControlHeight),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSizeToControl)});
			this.barSubItemMakeSameSize.Name = "barSubItemMakeSameSize";
			// 
			// commandBarItemSizeToControlWidth
			// 
			this.commandBarItemSizeToControlWidth.Caption = "";
			this.commandBarItemSizeToControlWidth.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.SizeToControlWidth;
			this.commandBarItemSizeToControlWidth.Enabled = false;
			this.commandBarItemSizeToControlWidth.Hint = "";
			this.commandBarItemSizeToControlWidth.Id = 18;
			this.commandBarItemSizeToControlWidth.ImageIndex = 24;
			this.commandBarItemSizeToControlWidth.Name = "commandBarItemSizeToControlWidth";
			// 
			// commandBarItemSizeToGrid
			// 
			this.commandBarItemSizeToGrid.Caption = "";
			this.commandBarItemSizeToGrid.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.SizeToGrid;
			this.commandBarItemSizeToGrid.Enabled = false;
			this.commandBarItemSizeToGrid.Hint = "";
			this.commandBarItemSizeToGrid.Id = 19;
			this.commandBarItemSizeToGrid.ImageIndex = 25;
			this.commandBarItemSizeToGrid.Name = "commandBarItemSizeToGrid";
			// 
			// commandBarItemSizeToControlHeight
			// 
			this.commandBarItemSizeToControlHeight.Caption = "";
			this.commandBarItemSizeToControlHeight.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.SizeToControlHeight;
			this.commandBarItemSizeToControlHeight.Enabled = false;
			this.commandBarItemSizeToControlHeight.Hint = "";
			this.commandBarItemSizeToControlHeight.Id = 20;
			this.commandBarItemSizeToControlHeight.ImageIndex = 26;
			this.commandBarItemSizeToControlHeight.Name = "commandBarItemSizeToControlHeight";
			// 
			// commandBarItemSizeToControl
			// 
			this.commandBarItemSizeToControl.Caption = "";
			this.commandBarItemSizeToControl.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.SizeToControl;
			this.commandBarItemSizeToControl.Enabled = false;
			this.commandBarItemSizeToControl.Hint = "";
			this.commandBarItemSizeToControl.Id = 21;
			this.commandBarItemSizeToControl.ImageIndex = 27;
			this.commandBarItemSizeToControl.Name = "commandBarItemSizeToControl";
			// 
			// barSubItemHorizontalSpacing
			// 
			this.barSubItemHorizontalSpacing.Caption = "";
			this.barSubItemHorizontalSpacing.Id = 56;
			this.barSubItemHorizontalSpacing.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemHorizSpaceMakeEqual, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemHorizSpaceIncrease),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemHorizSpaceDecrease),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemHorizSpaceConcatenate)});
			this.barSubItemHorizontalSpacing.Name = "barSubItemHorizontalSpacing";
			// 
			// commandBarItemHorizSpaceMakeEqual
			// 
			this.commandBarItemHorizSpaceMakeEqual.Caption = "";
			this.commandBarItemHorizSpaceMakeEqual.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.HorizSpaceMakeEqual;
			this.commandBarItemHorizSpaceMakeEqual.Enabled = false;
			this.commandBarItemHorizSpaceMakeEqual.Hint = "";
			this.commandBarItemHorizSpaceMakeEqual.Id = 22;
			this.commandBarItemHorizSpaceMakeEqual.ImageIndex = 28;
			this.commandBarItemHorizSpaceMakeEqual.Name = "commandBarItemHorizSpaceMakeEqual";
			// 
			// commandBarItemHorizSpaceIncrease
			// 
			this.commandBarItemHorizSpaceIncrease.Caption = "";
			this.commandBarItemHorizSpaceIncrease.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.HorizSpaceIncrease;
			this.commandBarItemHorizSpaceIncrease.Enabled = false;
			this.commandBarItemHorizSpaceIncrease.Hint = "";
			this.commandBarItemHorizSpaceIncrease.Id = 23;
			this.commandBarItemHorizSpaceIncrease.ImageIndex = 29;
			this.commandBarItemHorizSpaceIncrease.Name = "commandBarItemHorizSpaceIncrease";
			// 
			// commandBarItemHorizSpaceDecrease
			// 
			this.commandBarItemHorizSpaceDecrease.Caption = "";
			this.commandBarItemHorizSpaceDecrease.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.HorizSpaceDecrease;
			this.commandBarItemHorizSpaceDecrease.Enabled = false;
			this.commandBarItemHorizSpaceDecrease.Hint = "";
			this.commandBarItemHorizSpaceDecrease.Id = 24;
			this.commandBarItemHorizSpaceDecrease.ImageIndex = 30;
			this.commandBarItemHorizSpaceDecrease.Name = "commandBarItemHorizSpaceDecrease";
			// 
			// commandBarItemHorizSpaceConcatenate
			// 
			this.commandBarItemHorizSpaceConcatenate.Caption = "";
			this.commandBarItemHorizSpaceConcatenate.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.HorizSpaceConcatenate;
			this.commandBarItemHorizSpaceConcatenate.Enabled = false;
			this.commandBarItemHorizSpaceConcatenate.Hint = "";
			this.commandBarItemHorizSpaceConcatenate.Id = 25;
			this.commandBarItemHorizSpaceConcatenate.ImageIndex = 31;
			this.commandBarItemHorizSpaceConcatenate.Name = "commandBarItemHorizSpaceConcatenate";
			// 
			// barSubItemVerticalSpacing
			// 
			this.barSubItemVerticalSpacing.Caption = "";
			this.barSubItemVerticalSpacing.Id = 57;
			this.barSubItemVerticalSpacing.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemVertSpaceMakeEqual, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemVertSpaceIncrease),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemVertSpaceDecrease),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemVertSpaceConcatenate)});
			this.barSubItemVerticalSpacing.Name = "barSubItemVerticalSpacing";
			// 
			// commandBarItemVertSpaceMakeEqual
			// 
			this.commandBarItemVertSpaceMakeEqual.Caption = "";
			this.commandBarItemVertSpaceMakeEqual.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.VertSpaceMakeEqual;
			this.commandBarItemVertSpaceMakeEqual.Enabled = false;
			this.commandBarItemVertSpaceMakeEqual.Hint = "";
			this.commandBarItemVertSpaceMakeEqual.Id = 26;
			this.commandBarItemVertSpaceMakeEqual.ImageIndex = 32;
			this.commandBarItemVertSpaceMakeEqual.Name = "commandBarItemVertSpaceMakeEqual";
			// 
			// commandBarItemVertSpaceIncrease
			// 
			this.commandBarItemVertSpaceIncrease.Caption = "";
			this.commandBarItemVertSpaceIncrease.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.VertSpaceIncrease;
			this.commandBarItemVertSpaceIncrease.Enabled = false;
			this.commandBarItemVertSpaceIncrease.Hint = "";
			this.commandBarItemVertSpaceIncrease.Id = 27;
			this.commandBarItemVertSpaceIncrease.ImageIndex = 33;
			this.commandBarItemVertSpaceIncrease.Name = "commandBarItemVertSpaceIncrease";
			// 
			// commandBarItemVertSpaceDecrease
			// 
			this.commandBarItemVertSpaceDecrease.Caption = "";
			this.commandBarItemVertSpaceDecrease.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.VertSpaceDecrease;
			this.commandBarItemVertSpaceDecrease.Enabled = false;
			this.commandBarItemVertSpaceDecrease.Hint = "";
			this.commandBarItemVertSpaceDecrease.Id = 28;
			this.commandBarItemVertSpaceDecrease.ImageIndex = 34;
			this.commandBarItemVertSpaceDecrease.Name = "commandBarItemVertSpaceDecrease";
			// 
			// commandBarItemVertSpaceConcatenate
			// 
			this.commandBarItemVertSpaceConcatenate.Caption = "";
			this.commandBarItemVertSpaceConcatenate.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.VertSpaceConcatenate;
			this.commandBarItemVertSpaceConcatenate.Enabled = false;
			this.commandBarItemVertSpaceConcatenate.Hint = "";
			this.commandBarItemVertSpaceConcatenate.Id = 29;
			this.commandBarItemVertSpaceConcatenate.ImageIndex = 35;
			this.commandBarItemVertSpaceConcatenate.Name = "commandBarItemVertSpaceConcatenate";
			// 
			// barSubItemCenterInForm
			// 
			this.barSubItemCenterInForm.Caption = "";
			this.barSubItemCenterInForm.Id = 58;
			this.barSubItemCenterInForm.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCenterHorizontally, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCenterVertically)});
			this.barSubItemCenterInForm.Name = "barSubItemCenterInForm";
			// 
			// commandBarItemCenterHorizontally
			// 
			this.commandBarItemCenterHorizontally.Caption = "";
			this.commandBarItemCenterHorizontally.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.CenterHorizontally;
			this.commandBarItemCenterHorizontally.Enabled = false;
			this.commandBarItemCenterHorizontally.Hint = "";
			this.commandBarItemCenterHorizontally.Id = 30;
			this.commandBarItemCenterHorizontally.ImageIndex = 36;
			this.commandBarItemCenterHorizontally.Name = "commandBarItemCenterHorizontally";
			// 
			// commandBarItemCenterVertically
			// 
			this.commandBarItemCenterVertically.Caption = "";
			this.commandBarItemCenterVertically.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.CenterVertically;
			this.commandBarItemCenterVertically.Enabled = false;
			this.commandBarItemCenterVertically.Hint = "";
			this.commandBarItemCenterVertically.Id = 31;
			this.commandBarItemCenterVertically.ImageIndex = 37;
			this.commandBarItemCenterVertically.Name = "commandBarItemCenterVertically";
			// 
			// barSubItemOrder
			// 
			this.barSubItemOrder.Caption = "";
			this.barSubItemOrder.Id = 59;
			this.barSubItemOrder.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemBringToFront, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSendToBack)});
			this.barSubItemOrder.Name = "barSubItemOrder";
			// 
			// commandBarItemBringToFront
			// 
			this.commandBarItemBringToFront.Caption = "";
			this.commandBarItemBringToFront.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.BringToFront;
			this.commandBarItemBringToFront.Enabled = false;
			this.commandBarItemBringToFront.Hint = "";
			this.commandBarItemBringToFront.Id = 32;
			this.commandBarItemBringToFront.ImageIndex = 38;
			this.commandBarItemBringToFront.Name = "commandBarItemBringToFront";
			// 
			// commandBarItemSendToBack
			// 
			this.commandBarItemSendToBack.Caption = "";
			this.commandBarItemSendToBack.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.SendToBack;
			this.commandBarItemSendToBack.Enabled = false;
			this.commandBarItemSendToBack.Hint = "";
			this.commandBarItemSendToBack.Id = 33;
			this.commandBarItemSendToBack.ImageIndex = 39;
			this.commandBarItemSendToBack.Name = "commandBarItemSendToBack";
			// 
			// barSubItemWindow
			// 
			this.barSubItemWindow.Caption = "";
			this.barSubItemWindow.Id = 65;
			this.barSubItemWindow.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarCheckItemTabbedInterface, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCascade),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemTileHorizontal),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemTileVertical),
            new DevExpress.XtraBars.LinkPersistInfo(this.barMdiChildrenListItem1, true)});
			this.barSubItemWindow.Name = "barSubItemWindow";
			// 
			// commandBarCheckItemTabbedInterface
			// 
			this.commandBarCheckItemTabbedInterface.Caption = "";
			this.commandBarCheckItemTabbedInterface.Checked = true;
			this.commandBarCheckItemTabbedInterface.CheckedCommand = DevExpress.XtraReports.UserDesigner.ReportCommand.ShowTabbedInterface;
			this.commandBarCheckItemTabbedInterface.Enabled = false;
			this.commandBarCheckItemTabbedInterface.Hint = "";
			this.commandBarCheckItemTabbedInterface.Id = 66;
			this.commandBarCheckItemTabbedInterface.Name = "commandBarCheckItemTabbedInterface";
			this.commandBarCheckItemTabbedInterface.UncheckedCommand = DevExpress.XtraReports.UserDesigner.ReportCommand.ShowWindowInterface;
			// 
			// commandBarItemCascade
			// 
			this.commandBarItemCascade.Caption = "";
			this.commandBarItemCascade.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.MdiCascade;
			this.commandBarItemCascade.Enabled = false;
			this.commandBarItemCascade.Hint = "";
			this.commandBarItemCascade.Id = 67;
			this.commandBarItemCascade.ImageIndex = 40;
			this.commandBarItemCascade.Name = "commandBarItemCascade";
			// 
			// commandBarItemTileHorizontal
			// 
			this.commandBarItemTileHorizontal.Caption = "";
			this.commandBarItemTileHorizontal.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.MdiTileHorizontal;
			this.commandBarItemTileHorizontal.Enabled = false;
			this.commandBarItemTileHorizontal.Hint = "";
			this.commandBarItemTileHorizontal.Id = 68;
			this.commandBarItemTileHorizontal.ImageIndex = 41;
			this.commandBarItemTileHorizontal.Name = "commandBarItemTileHorizontal";
			// 
			// commandBarItemTileVertical
			// 
			this.commandBarItemTileVertical.Caption = "";
			this.commandBarItemTileVertical.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.MdiTileVertical;
			this.commandBarItemTileVertical.Enabled = false;
			this.commandBarItemTileVertical.Hint = "";
			this.commandBarItemTileVertical.Id = 69;
			this.commandBarItemTileVertical.ImageIndex = 42;
			this.commandBarItemTileVertical.Name = "commandBarItemTileVertical";
			// 
			// barMdiChildrenListItem1
			// 
			this.barMdiChildrenListItem1.Caption = "";
			this.barMdiChildrenListItem1.Id = 70;
			this.barMdiChildrenListItem1.Name = "barMdiChildrenListItem1";
			// 
			// designBar2
			// 
			this.designBar2.BarName = "";
			this.designBar2.DockCol = 0;
			this.designBar2.DockRow = 1;
			this.designBar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top;
			this.designBar2.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemNewReport),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemOpenFile),
            new DevExpress.XtraBars.LinkPersistInfo(this.barButtonItemSave),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCut, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCopy),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemPaste),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemUndo, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemRedo)});
			this.designBar2.Text = "";
			// 
			// designBar3
			// 
			this.designBar3.BarName = "";
			this.designBar3.DockCol = 1;
			this.designBar3.DockRow = 1;
			this.designBar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Top;
			this.designBar3.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barEditItemFontName),
            new DevExpress.XtraBars.LinkPersistInfo(this.barEditItemFontSize),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemFontBold),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemFontItalic),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemFontUnderline),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandColorBarItemForeColor, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandColorBarItemBackColor),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemJustifyLeft, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemJustifyCenter),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemJustifyRight),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemJustifyJustify)});
			this.designBar3.Text = "";
			// 
			// barEditItemFontName
			// 
			this.barEditItemFontName.Caption = "";
			this.barEditItemFontName.Edit = this.recentlyUsedItemsComboBox1;
			this.barEditItemFontName.Hint = "";
			this.barEditItemFontName.Id = 0;
			this.barEditItemFontName.Name = "barEditItemFontName";
			this.barEditItemFontName.Width = 120;
			// 
			// recentlyUsedItemsComboBox1
			// 
			this.recentlyUsedItemsComboBox1.AutoHeight = false;
			this.recentlyUsedItemsComboBox1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
			this.recentlyUsedItemsComboBox1.DropDownRows = 12;
			this.recentlyUsedItemsComboBox1.Name = "recentlyUsedItemsComboBox1";
			this.recentlyUsedItemsComboBox1.UseParentBackground = true;
			// 
			// barEditItemFontSize
			// 
			this.barEditItemFontSize.Caption = "";
			this.barEditItemFontSize.Edit = this.designRepositoryItemComboBox1;
			this.barEditItemFontSize.Hint = "";
			this.barEditItemFontSize.Id = 1;
			this.barEditItemFontSize.Name = "barEditItemFontSize";
			this.barEditItemFontSize.Width = 55;
			// 
			// designRepositoryItemComboBox1
			// 
			this.designRepositoryItemComboBox1.AutoHeight = false;
			this.designRepositoryItemComboBox1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
			this.designRepositoryItemComboBox1.Name = "designRepositoryItemComboBox1";
			this.designRepositoryItemComboBox1.UseParentBackground = true;
			// 
			// designBar4
			// 
			this.designBar4.BarName = "";
			this.designBar4.DockCol = 0;
			this.designBar4.DockRow = 2;
			this.designBar4.DockStyle = DevExpress.XtraBars.BarDockStyle.Top;
			this.designBar4.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignToGrid),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignLeft, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignVerticalCenters),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignRight),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignTop, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignHorizontalCenters),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemAlignBottom),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSizeToControlWidth, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSizeToGrid),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSizeToControlHeight),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSizeToControl),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemHorizSpaceMakeEqual, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemHorizSpaceIncrease),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemHorizSpaceDecrease),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemHorizSpaceConcatenate),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemVertSpaceMakeEqual, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemVertSpaceIncrease),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemVertSpaceDecrease),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemVertSpaceConcatenate),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCenterHorizontally, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemCenterVertically),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemBringToFront, true),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemSendToBack)});
			this.designBar4.Text = "";
			// 
			// designBar5
			// 
			this.designBar5.BarName = "";
			this.designBar5.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom;
			this.designBar5.DockCol = 0;
			this.designBar5.DockRow = 0;
			this.designBar5.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom;
			this.designBar5.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barStaticItemHint)});
			this.designBar5.OptionsBar.AllowQuickCustomization = false;
			this.designBar5.OptionsBar.DrawDragBorder = false;
			this.designBar5.OptionsBar.UseWholeRow = true;
			this.designBar5.Text = "";
			// 
			// barStaticItemHint
			// 
			this.barStaticItemHint.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring;
			this.barStaticItemHint.Id = 42;
			this.barStaticItemHint.Name = "barStaticItemHint";
			this.barStaticItemHint.TextAlignment = System.Drawing.StringAlignment.Near;
			this.barStaticItemHint.Width = 32;
			// 
			// bar1
			// 
			this.bar1.BarName = "";
			this.bar1.DockCol = 1;
			this.bar1.DockRow = 2;
			this.bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top;
			this.bar1.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemZoomOut),
            new DevExpress.XtraBars.LinkPersistInfo(this.xrZoomBarEditItem1),
            new DevExpress.XtraBars.LinkPersistInfo(this.commandBarItemZoomIn)});
			this.bar1.Text = "";
			// 
			// commandBarItemZoomOut
			// 
			this.commandBarItemZoomOut.Caption = "";
			this.commandBarItemZoomOut.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.ZoomOut;
			this.commandBarItemZoomOut.Enabled = false;
			this.commandBarItemZoomOut.Hint = "";
			this.commandBarItemZoomOut.Id = 72;
			this.commandBarItemZoomOut.ImageIndex = 43;
			this.commandBarItemZoomOut.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Subtract));
			this.commandBarItemZoomOut.Name = "commandBarItemZoomOut";
			// 
			// xrZoomBarEditItem1
			// 
			this.xrZoomBarEditItem1.Caption = "";
			this.xrZoomBarEditItem1.Edit = this.designRepositoryItemComboBox2;
			this.xrZoomBarEditItem1.Enabled = false;
			this.xrZoomBarEditItem1.Hint = "";
			this.xrZoomBarEditItem1.Id = 73;
			this.xrZoomBarEditItem1.Name = "xrZoomBarEditItem1";
			this.xrZoomBarEditItem1.Width = 70;
			// 
			// designRepositoryItemComboBox2
			// 
			this.designRepositoryItemComboBox2.AutoComplete = false;
			this.designRepositoryItemComboBox2.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
			this.designRepositoryItemComboBox2.Name = "designRepositoryItemComboBox2";
			this.designRepositoryItemComboBox2.UseParentBackground = true;
			// 
			// commandBarItemZoomIn
			// 
			this.commandBarItemZoomIn.Caption = "";
			this.commandBarItemZoomIn.Command = DevExpress.XtraReports.UserDesigner.ReportCommand.ZoomIn;
			this.commandBarItemZoomIn.Enabled = false;
			this.commandBarItemZoomIn.Hint = "";
			this.commandBarItemZoomIn.Id = 74;
			this.commandBarItemZoomIn.ImageIndex = 44;
			this.commandBarItemZoomIn.ItemShortcut = new DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Add));
			this.commandBarItemZoomIn.Name = "commandBarItemZoomIn";
			// 
			// barDockControlTop
			// 
			this.barDockControlTop.CausesValidation = false;
			this.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top;
			this.barDockControlTop.Location = new System.Drawing.Point(0, 0);
			this.barDockControlTop.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.barDockControlTop.Size = new System.Drawing.Size(1343, 94);
			// 
			// barDockControlBottom
			// 
			this.barDockControlBottom.CausesValidation = false;
			this.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.barDockControlBottom.Location = new System.Drawing.Point(0, 749);
			this.barDockControlBottom.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.barDockControlBottom.Size = new System.Drawing.Size(1343, 28);
			// 
			// barDockControlLeft
			// 
			this.barDockControlLeft.CausesValidation = false;
			this.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left;
			this.barDockControlLeft.Location = new System.Drawing.Point(0, 94);
			this.barDockControlLeft.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.barDockControlLeft.Size = new System.Drawing.Size(0, 655);
			// 
			// barDockControlRight
			// 
			this.barDockControlRight.CausesValidation = false;
			this.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right;
			this.barDockControlRight.Location = new System.Drawing.Point(1343, 94);
			this.barDockControlRight.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.barDockControlRight.Size = new System.Drawing.Size(0, 655);
			// 
			// xrDesignDockManager1
			// 
			this.xrDesignDockManager1.Form = this;
			this.xrDesignDockManager1.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("xrDesignDockManager1.ImageStream")));
			this.xrDesignDockManager1.RootPanels.AddRange(new DevExpress.XtraBars.Docking.DockPanel[] {
            this.dockManager1});
			this.xrDesignDockManager1.TopZIndexControls.AddRange(new string[] {
            "",
            "",
            "",
            "",
            ""});
			this.xrDesignDockManager1.XRDesignPanel = this.ReportDesigner1;
			// 
			// dockManager1
			// 
			this.dockManager1.ActiveChild = this.propertyGridDockPanel;
			this.dockManager1.Controls.Add(this.toolBoxDockPanel);
			this.dockManager1.Controls.Add(this.errorListDockPanel1);
			this.dockManager1.Controls.Add(this.groupAndSortDockPanel1);
			this.dockManager1.Controls.Add(this.reportExplorerDockPanel1);
			this.dockManager1.Controls.Add(this.fieldListDockPanel);
			this.dockManager1.Controls.Add(this.propertyGridDockPanel);
			this.dockManager1.Dock = DevExpress.XtraBars.Docking.DockingStyle.Left;
			this.dockManager1.ID = new System.Guid("00000000-0000-0000-0000-000000000001");
			this.dockManager1.ImageIndex = 2;
			this.dockManager1.Location = new System.Drawing.Point(0, 94);
			this.dockManager1.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.dockManager1.Name = "dockManager1";
			this.dockManager1.OriginalSize = new System.Drawing.Size(250, 200);
			this.dockManager1.Size = new System.Drawing.Size(250, 655);
			this.dockManager1.Tabbed = true;
			this.dockManager1.Text = "dockManager1";
			this.dockManager1.ActiveChildChanged += new DevExpress.XtraBars.Docking.DockPanelEventHandler(this.dockManager1_ActiveChildChanged);
			// 
			// propertyGridDockPanel
			// 
			this.propertyGridDockPanel.Controls.Add(this.designControlContainer1);
			this.propertyGridDockPanel.Dock = DevExpress.XtraBars.Docking.DockingStyle.Fill;
			this.propertyGridDockPanel.FloatVertical = true;
			this.propertyGridDockPanel.ID = new System.Guid("00000000-0000-0000-0000-000000000002");
			this.propertyGridDockPanel.ImageIndex = 2;
			this.propertyGridDockPanel.Location = new System.Drawing.Point(4, 24);
			this.propertyGridDockPanel.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.propertyGridDockPanel.Name = "propertyGridDockPanel";
			this.propertyGridDockPanel.OriginalSize = new System.Drawing.Size(323, 574);
			this.propertyGridDockPanel.Size = new System.Drawing.Size(242, 597);
			this.propertyGridDockPanel.Text = "";
			this.propertyGridDockPanel.XRDesignPanel = this.ReportDesigner1;
			// 
			// designControlContainer1
			// 
			this.designControlContainer1.Location = new System.Drawing.Point(0, 0);
			this.designControlContainer1.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.designControlContainer1.Name = "designControlContainer1";
			this.designControlContainer1.Size = new System.Drawing.Size(242, 597);
			this.designControlContainer1.TabIndex = 0;
			// 
			// ReportDesigner1
			// 
			this.ReportDesigner1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ReportDesigner1.Location = new System.Drawing.Point(250, 94);
			this.ReportDesigner1.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.ReportDesigner1.Name = "ReportDesigner1";
			this.ReportDesigner1.Size = new System.Drawing.Size(1093, 655);
			this.ReportDesigner1.TabIndex = 7;
			this.ReportDesigner1.ReportStateChanged += new DevExpress.XtraReports.UserDesigner.ReportStateEventHandler(this.ReportDesigner1_ReportStateChanged);
			// 
			// toolBoxDockPanel
			// 
			this.toolBoxDockPanel.Controls.Add(this.designControlContainer2);
			this.toolBoxDockPanel.Dock = DevExpress.XtraBars.Docking.DockingStyle.Fill;
			this.toolBoxDockPanel.ID = new System.Guid("00000000-0000-0000-0000-000000000003");
			this.toolBoxDockPanel.ImageIndex = 4;
			this.toolBoxDockPanel.Location = new System.Drawing.Point(4, 24);
			this.toolBoxDockPanel.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.toolBoxDockPanel.Name = "toolBoxDockPanel";
			this.toolBoxDockPanel.OriginalSize = new System.Drawing.Size(323, 574);
			this.toolBoxDockPanel.Size = new System.Drawing.Size(242, 597);
			this.toolBoxDockPanel.Text = "";
			this.toolBoxDockPanel.XRDesignPanel = this.ReportDesigner1;
			// 
			// designControlContainer2
			// 
			this.designControlContainer2.Location = new System.Drawing.Point(0, 0);
			this.designControlContainer2.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.designControlContainer2.Name = "designControlContainer2";
			this.designControlContainer2.Size = new System.Drawing.Size(242, 597);
			this.designControlContainer2.TabIndex = 0;
			// 
			// errorListDockPanel1
			// 
			this.errorListDockPanel1.Controls.Add(this.designControlContainer3);
			this.errorListDockPanel1.Dock = DevExpress.XtraBars.Docking.DockingStyle.Fill;
			this.errorListDockPanel1.ID = new System.Guid("00000000-0000-0000-0000-000000000004");
			this.errorListDockPanel1.ImageIndex = 5;
			this.errorListDockPanel1.Location = new System.Drawing.Point(4, 24);
			this.errorListDockPanel1.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.errorListDockPanel1.Name = "errorListDockPanel1";
			this.errorListDockPanel1.OriginalSize = new System.Drawing.Size(323, 574);
			this.errorListDockPanel1.Size = new System.Drawing.Size(242, 597);
			this.errorListDockPanel1.Text = "";
			this.errorListDockPanel1.XRDesignPanel = this.ReportDesigner1;
			// 
			// designControlContainer3
			// 
			this.designControlContainer3.Location = new System.Drawing.Point(0, 0);
			this.designControlContainer3.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.designControlContainer3.Name = "designControlContainer3";
			this.designControlContainer3.Size = new System.Drawing.Size(242, 597);
			this.designControlContainer3.TabIndex = 0;
			// 
			// groupAndSortDockPanel1
			// 
			this.groupAndSortDockPanel1.Controls.Add(this.designControlContainer4);
			this.groupAndSortDockPanel1.Dock = DevExpress.XtraBars.Docking.DockingStyle.Fill;
			this.groupAndSortDockPanel1.ID = new System.Guid("00000000-0000-0000-0000-000000000005");
			this.groupAndSortDockPanel1.ImageIndex = 1;
			this.groupAndSortDockPanel1.Location = new System.Drawing.Point(4, 24);
			this.groupAndSortDockPanel1.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.groupAndSortDockPanel1.Name = "groupAndSortDockPanel1";
			this.groupAndSortDockPanel1.OriginalSize = new System.Drawing.Size(323, 574);
			this.groupAndSortDockPanel1.Size = new System.Drawing.Size(242, 597);
			this.groupAndSortDockPanel1.Text = "";
			this.groupAndSortDockPanel1.XRDesignPanel = this.ReportDesigner1;
			// 
			// designControlContainer4
			// 
			this.designControlContainer4.Location = new System.Drawing.Point(0, 0);
			this.designControlContainer4.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.designControlContainer4.Name = "designControlContainer4";
			this.designControlContainer4.Size = new System.Drawing.Size(242, 597);
			this.designControlContainer4.TabIndex = 0;
			// 
			// reportExplorerDockPanel1
			// 
			this.reportExplorerDockPanel1.Controls.Add(this.designControlContainer5);
			this.reportExplorerDockPanel1.Dock = DevExpress.XtraBars.Docking.DockingStyle.Fill;
			this.reportExplorerDockPanel1.ID = new System.Guid("00000000-0000-0000-0000-000000000006");
			this.reportExplorerDockPanel1.ImageIndex = 3;
			this.reportExplorerDockPanel1.Location = new System.Drawing.Point(4, 24);
			this.reportExplorerDockPanel1.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.reportExplorerDockPanel1.Name = "reportExplorerDockPanel1";
			this.reportExplorerDockPanel1.OriginalSize = new System.Drawing.Size(323, 574);
			this.reportExplorerDockPanel1.Size = new System.Drawing.Size(242, 597);
			this.reportExplorerDockPanel1.Text = "";
			this.reportExplorerDockPanel1.XRDesignPanel = this.ReportDesigner1;
			// 
			// designControlContainer5
			// 
			this.designControlContainer5.Location = new System.Drawing.Point(0, 0);
			this.designControlContainer5.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.designControlContainer5.Name = "designControlContainer5";
			this.designControlContainer5.Size = new System.Drawing.Size(242, 597);
			this.designControlContainer5.TabIndex = 0;
			// 
			// fieldListDockPanel
			// 
			this.fieldListDockPanel.Controls.Add(this.designControlContainer6);
			this.fieldListDockPanel.Dock = DevExpress.XtraBars.Docking.DockingStyle.Fill;
			this.fieldListDockPanel.ID = new System.Guid("00000000-0000-0000-0000-000000000007");
			this.fieldListDockPanel.ImageIndex = 0;
			this.fieldListDockPanel.Location = new System.Drawing.Point(4, 24);
			this.fieldListDockPanel.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.fieldListDockPanel.Name = "fieldListDockPanel";
			this.fieldListDockPanel.OriginalSize = new System.Drawing.Size(323, 574);
			this.fieldListDockPanel.Size = new System.Drawing.Size(242, 597);
			this.fieldListDockPanel.Text = "";
			this.fieldListDockPanel.XRDesignPanel = this.ReportDesigner1;
			// 
			// designControlContainer6
			// 
			this.designControlContainer6.Location = new System.Drawing.Point(0, 0);
			this.designControlContainer6.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.designControlContainer6.Name = "designControlContainer6";
			this.designControlContainer6.Size = new System.Drawing.Size(242, 597);
			this.designControlContainer6.TabIndex = 0;
			// 
			// barButtonItem1
			// 
			this.barButtonItem1.Caption = "";
			this.barButtonItem1.Id = 76;
			this.barButtonItem1.Name = "barButtonItem1";
			// 
			// ReportEditor2
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(1343, 777);
			this.Controls.Add(this.ReportDesigner1);
			this.Controls.Add(this.dockManager1);
			this.Controls.Add(this.barDockControlLeft);
			this.Controls.Add(this.barDockControlRight);
			this.Controls.Add(this.barDockControlBottom);
			this.Controls.Add(this.barDockControlTop);
			this.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
			this.Name = "ReportEditor2";
			this.Text = "ReportEditor2";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ReportEditor_FormClosing);
			this.Load += new System.EventHandler(this.ReportEditorForm_Load);
			((System.ComponentModel.ISupportInitialize)(this.xrDesignBarManager1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.recentlyUsedItemsComboBox1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.designRepositoryItemComboBox1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.designRepositoryItemComboBox2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.xrDesignDockManager1)).EndInit();
			this.dockManager1.ResumeLayout(false);
			this.propertyGridDockPanel.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.ReportDesigner1)).EndInit();
			this.toolBoxDockPanel.ResumeLayout(false);
			this.errorListDockPanel1.ResumeLayout(false);
			this.groupAndSortDockPanel1.ResumeLayout(false);
			this.reportExplorerDockPanel1.ResumeLayout(false);
			this.fieldListDockPanel.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		#endregion


	}
}
