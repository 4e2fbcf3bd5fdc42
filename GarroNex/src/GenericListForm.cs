#region Using

using System;
using System.ComponentModel;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using CSLA ;
using GARRATO.GarroNex.BLL; 
using GarroNex.PlugIn;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win;
using Infragistics.Win.Misc;

#endregion

namespace GarroNex
{
	/// <summary>
	/// Summary description for GridForm.
	/// </summary>
	public class GenericListForm : System.Windows.Forms.Form
	{
		private Infragistics.Win.UltraWinGrid.UltraGrid grid;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbarsManager;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaLeft;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaRight;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaTop;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaBottom;
		private System.Windows.Forms.HelpProvider helpProvider;
		private System.ComponentModel.IContainer components;

		string bizObjectKey="";
		bool closeWithoutPrompt=false;				//IF AN EXCEPTION occured on save and we know why we just close the window without prompting
		bool changesMade=false;				//Has anything been saved?
		SecurityLevelTypes securityLevel= SecurityLevelTypes.NoAccess;
		string colorArgbColumn="";

		public GenericListForm()
		{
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
					components.Dispose();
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
			//BEGIN Ultra Designer Block

			components = new System.ComponentModel.Container();
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar(A.W.A(77622));
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(A.W.A(4691));
			Infragistics.Win.UltraWinToolbars.ListTool listTool1 = new Infragistics.Win.UltraWinToolbars.ListTool(A.W.A(5176));
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(A.W.A(4691));
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ListTool listTool2 = new Infragistics.Win.UltraWinToolbars.ListTool(A.W.A(5176));
			grid = new Infragistics.Win.UltraWinGrid.UltraGrid();
			toolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(components);
			dockAreaLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			dockAreaRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			dockAreaTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			dockAreaBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			helpProvider = new System.Windows.Forms.HelpProvider();
			((System.ComponentModel.ISupportInitialize)(this.grid)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).BeginInit();
			this.SuspendLayout();
			// 
			// grid
			// 
			this.grid.Cursor = System.Windows.Forms.Cursors.Hand;
			this.grid.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnTop;
			this.grid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
			this.grid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True;
			this.grid.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True;
			this.grid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.grid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended;
			this.grid.Dock = System.Windows.Forms.DockStyle.Fill;
			this.grid.Location = new System.Drawing.Point(0, 23);
			this.grid.Name = A.W.A(9303);
			this.grid.Size = new System.Drawing.Size(704, 494);
			this.grid.TabIndex = 0;
			this.grid.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.grid_InitializeRow);
			this.grid.AfterRowsDeleted += new System.EventHandler(grid_AfterRowsDeleted);
			this.grid.CellChange += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.grid_CellChange);
			this.grid.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(grid_ClickCellButton);
			this.grid.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.grid_MouseEnterElement);
			// 
			// toolbarsManager
			// 
			this.toolbarsManager.DesignerFlags = 1;
			this.toolbarsManager.DockWithinContainer = this;
			this.toolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			this.toolbarsManager.ShowFullMenusDelay = 500;
			ultraToolbar1.DockedColumn = 0;
			ultraToolbar1.DockedRow = 0;
			ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																																										 popupMenuTool1});
			ultraToolbar1.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar1.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar1.Text = A.W.A(77622);
			this.toolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
																																	 ultraToolbar1});
			listTool1.DisplayCheckmark = false;
			appearance1.Image = global::A.B.Print32;
			popupMenuTool2.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
			appearance2.Image = global::A.B.Print16;
			popupMenuTool2.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
			popupMenuTool2.SharedPropsInternal.Caption = A.W.A(4691);
			popupMenuTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
			popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																																											listTool2});
			this.toolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																																 listTool1,
																																 popupMenuTool2});
			this.toolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.toolbarsManager_ToolClick);
			// 
			// dockAreaLeft
			// 
			this.dockAreaLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.dockAreaLeft.BackColor = System.Drawing.SystemColors.Control;
			this.dockAreaLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this.dockAreaLeft.ForeColor = System.Drawing.SystemColors.ControlText;
			this.dockAreaLeft.Location = new System.Drawing.Point(0, 23);
			this.dockAreaLeft.Name = A.W.A(77653);
			this.dockAreaLeft.Size = new System.Drawing.Size(0, 494);
			this.dockAreaLeft.ToolbarsManager = this.toolbarsManager;
			// 
			// dockAreaRight
			// 
			this.dockAreaRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.dockAreaRight.BackColor = System.Drawing.SystemColors.Control;
			this.dockAreaRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this.dockAreaRight.ForeColor = System.Drawing.SystemColors.ControlText;
			this.dockAreaRight.Location = new System.Drawing.Point(704, 23);
			this.dockAreaRight.Name = A.W.A(77734);
			this.dockAreaRight.Size = new System.Drawing.Size(0, 494);
			this.dockAreaRight.ToolbarsManager = this.toolbarsManager;
			// 
			// dockAreaTop
			// 
			this.dockAreaTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.dockAreaTop.BackColor = System.Drawing.SystemColors.Control;
			this.dockAreaTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this.dockAreaTop.ForeColor = System.Drawing.SystemColors.ControlText;
			this.dockAreaTop.Location = new System.Drawing.Point(0, 0);
			this.dockAreaTop.Name = A.W.A(77817);
			this.dockAreaTop.Size = new System.Drawing.Size(704, 23);
			this.dockAreaTop.ToolbarsManager = this.toolbarsManager;
			// 
			// dockAreaBottom
			// 
			this.dockAreaBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.dockAreaBottom.BackColor = System.Drawing.SystemColors.Control;
			this.dockAreaBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this.dockAreaBottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this.dockAreaBottom.Location = new System.Drawing.Point(0, 517);
			this.dockAreaBottom.Name = A.W.A(77896);
			this.dockAreaBottom.Size = new System.Drawing.Size(704, 0);
			this.dockAreaBottom.ToolbarsManager = this.toolbarsManager;
			// 
			// GridForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(704, 517);
			this.Controls.Add(this.grid);
			this.Controls.Add(this.dockAreaLeft);
			this.Controls.Add(this.dockAreaRight);
			this.Controls.Add(this.dockAreaBottom);
			this.Controls.Add(this.dockAreaTop);
			helpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			this.Name = A.W.A(77622);
			helpProvider.SetShowHelp(this, true);
			this.ShowInTaskbar = false;
			this.Closing += new System.ComponentModel.CancelEventHandler(this.GenericListForm_Closing);
			this.Load += new System.EventHandler(this.GenericListForm_Load);
			((System.ComponentModel.ISupportInitialize)(this.grid)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).EndInit();
			this.ResumeLayout(false);

		}//end build designer
		#endregion

		#region BeforeAndAfterLoad and Close

		private void GenericListForm_Load(object sender, System.EventArgs e)
		{
			helpProvider.HelpNamespace = Util.BaseHelpUrl+"#Using_Grid_Lists.htm";

			//set the icon to the editor icon for the bizobject
			this.Icon=global::A.B.GenericSubgrid16icon;

			//get this forms security level
			if (securityLevel < SecurityLevelTypes.ReadOnly)
			{
				MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("Your current login does not permit the use of the {0} object."), bizObjectKey));
				Close();
				return;
			}
				
		   	switch (securityLevel)
			{
				case SecurityLevelTypes.ReadOnly:
					this.grid.DisplayLayout.Override.AllowUpdate=DefaultableBoolean.False;
					this.grid.DisplayLayout.Override.AllowAddNew=AllowAddNew.No;
					this.grid.DisplayLayout.Override.AllowDelete=DefaultableBoolean.False;
					break;					
				case SecurityLevelTypes.ReadWrite:
					this.grid.DisplayLayout.Override.AllowUpdate=DefaultableBoolean.True;
					this.grid.DisplayLayout.Override.AllowAddNew=AllowAddNew.FixedAddRowOnTop;
					// With ReadWrite rights the user can add and edit rows but not delete them;
					// deleting also needs the delete button, added below only above ReadWrite.
					this.grid.DisplayLayout.Override.AllowDelete=DefaultableBoolean.False;
					break;
				case SecurityLevelTypes.ReadWriteDelete:
					this.grid.DisplayLayout.Override.AllowUpdate=DefaultableBoolean.True;
					this.grid.DisplayLayout.Override.AllowAddNew=AllowAddNew.FixedAddRowOnTop;
					this.grid.DisplayLayout.Override.AllowDelete=DefaultableBoolean.True;
					break;
			}

			this.grid.DisplayLayout.Override.HeaderClickAction=HeaderClickAction.SortSingle;
			grid.Text="";

			
			//Load form settings from settings file - do this BEFORE localization and row loading so if there's a bad column setting localization and validation doesn't have a fit
			Util.LoadFormCustomization(bizObjectKey, this, toolbarsManager, false);

			Util.LocalizeHelperInsertMenu(toolbarsManager, this);
			Util.Localize(this);

			//Permit delete only with sufficient rights
			if (securityLevel > SecurityLevelTypes.ReadWrite)
				Util.GridAddDeleteButton(grid);
			else
				Util.GridRemoveDeleteButton(grid);

				
			return;
		}


		private void GenericListForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			//Note that when user closes the grid with context buttons individual record updates can fail and they can be
			//warned via standard methods, this last save just pickes up anything left over - usually just deleted rows that arn't saved.

			 grid.UpdateData();
	

			// The finally block always stores the grid layout and form settings, even when the
			// save fails or the close is cancelled.
			try
			{
				if(!closeWithoutPrompt)
				{
					// IsSavable means dirty and valid. A dirty collection with broken rules cannot
					// be saved, so the user must choose between losing the edits and going back to
					// fix them.
					if(((BusinessCollectionBase)grid.DataSource).IsSavable)
					{
						// ChangesMade tells the caller that something was saved and that dependent
						// views may need reloading.
						changesMade=true;
						((BusinessCollectionBase)grid.DataSource).Save();
					}else 
					{		
						if (((BusinessCollectionBase)grid.DataSource).IsDirty)
						{
							//Uh oh, bad saves don't allow edits to be canceled and bad input just means they can keep what they entered but not save it
							//this form was closed w/o saving everything, we need to return them to it to fix if they want to save.
							DialogResult Answer=Util.PromptForBrokenRulesCancelSave();
							// Any answer other than Yes keeps the form open so the invalid edits
							// can be corrected.
							if (Answer != DialogResult.Yes)
							{ 
								e.Cancel=true;
							}

						}//endif data is dirty
					}//end isvalid()
				}//eof closeWithoutPrompt==false
			}catch(Exception ex)
			{
				Util.ReportSQLError(ex);
				// A failed final save keeps the window open so the unsaved changes are not lost
				// silently.
				e.Cancel=true;
			}finally
			{
				Util.SaveGridLayout(bizObjectKey,"","",grid);
				Util.SaveFormCustomization(bizObjectKey, this, toolbarsManager, false);
			}			
		}


		public bool ChangesMade
		{
			get{return changesMade;}
		}

		#endregion Before and after

		#region ColorGrid Utility 


		private void GenerateColorColumn(bool generateColumn) //true=generate color column, false=just generate formatter to convert int to argb for display purposes
		{
			if(generateColumn)//Color column in grid, editable, used with stocklocation and others which have a detail color value
				((UltraGridBase)grid).DisplayLayout.Bands[0].Columns.Add(A.W.A(78050),Util._ControlText.GetLocalizedText("Color"));

			((UltraGridBase)grid).DisplayLayout.Bands[0].Columns[A.W.A(78050)].DataType=typeof(System.Drawing.Color);
			foreach(UltraGridRow ugr in ((UltraGridBase)grid).Rows)
			{	
				// Each integer value is read as a full ARGB value, for example -65536 (0xFFFF0000)
				// becomes opaque red. A null or non-int value in the integer column makes this
				// cast throw.
				ugr.Cells[A.W.A(78050)].Value=Color.FromArgb((int)ugr.Cells[colorArgbColumn].Value);
			}		
			// Without committing, rows read back from the data source would not hold the converted
			// colours, and selecting the saved row later would fail.
			grid.UpdateData();//have to commit this data, otherwise getting row from datasource does not contain the changes
		}//end GenerateColorColumn

		/// <summary>
		/// This fires for every cell edit, so only a change to the Color column is copied back;
		/// other columns are left to normal binding.
		/// </summary>
		private void grid_CellChange(object sender, CellEventArgs e)//Note this also fires whenever the row is changed, ie select different row
		{
			//If color cell was changed then convert the api color object back into the argb value and apply it to the argbcolor field
			if(e.Cell.Column.Key==A.W.A(78050))//The actual color udpated cell
			{
				Color nc=(Color)e.Cell.EditorResolved.Value;
				// ToArgb keeps the alpha byte, so opaque colours are stored as negative integers,
				// for example opaque red is stored as -65536.
				e.Cell.Row.Cells[colorArgbColumn].Value=nc.ToArgb();				
			}
			
			//otherwise ignore, was a different cell in the row changed
		}

		#endregion ColorGrid Utility 


		#region Stock 
		private void PopulateStockLocationList()
		{
			//Now configure the binding for the PartsRecID
			if(((UltraGridBase)grid).DisplayLayout.ValueLists.Exists(A.W.A(78114)))//remove if exists (can't do inserts before)
			   ((UltraGridBase)grid).DisplayLayout.ValueLists.Remove(A.W.A(78114));

			Infragistics.Win.ValueList vlistStockLocation=((UltraGridBase)grid).DisplayLayout.ValueLists.Add(A.W.A(78114));
			//Populate the stock valuelists
			GenericNVList theList=GenericNVList.GetList(A.W.A(78129),A.W.A(10003), A.W.A(10010), true, true,true);
			for(int i=0;i<(theList.Count);i++)
			{
				// Each list key must be a Guid string, since the column stores Guid ids and new
				// Guid throws on any other text.
				Infragistics.Win.ValueListItem vlItem =vlistStockLocation.ValueListItems.Add(new System.Guid(((System.Collections.DictionaryEntry)theList.BindableList[i]).Key.ToString()),((System.Collections.DictionaryEntry)theList.BindableList[i]).Value.ToString());			
			}
			vlistStockLocation.SortStyle=Infragistics.Win.ValueListSortStyle.Ascending;
			
			((UltraGridBase)grid).DisplayLayout.Bands[0].Columns[A.W.A(8786)].ValueList=((UltraGridBase)grid).DisplayLayout.ValueLists[A.W.A(78114)];
			((UltraGridBase)grid).DisplayLayout.Bands[0].Columns[A.W.A(8786)].Style=Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
			((UltraGridBase)grid).DisplayLayout.Bands[0].Columns[A.W.A(8786)].AutoCompleteMode=Infragistics.Win.AutoCompleteMode.SuggestAppend;
			((UltraGridBase)grid).DisplayLayout.Bands[0].Columns[A.W.A(8786)].Hidden=false;
		}	
		#endregion Stock 

		#region Properties 

		/// <summary>
		/// SelectedRecordID
		/// Used to set a particular row in grid to current/selected, typically after a reload or 
		/// If none found or guid empty then no row is set
		/// </summary>
		public object SelectedRecordID
		{
			get{return selectedRecordID;}
			set
			{
				//This might be null if reloaded, so only take it if it's a guid type and not null
				if(value!=null)
				 selectedRecordID=(System.Guid)value;
			}
		}
		System.Guid selectedRecordID=System.Guid.Empty;

		/// <summary>
		/// Data Source Object
		/// </summary>
		public object GridDataSource
		{
			set
			{
				((UltraGridBase)grid).DataSource=value;
				//Hide the fields the user should never care about
			 	Util.GridHideEditableBizObjectInternalFields(grid);
				//get the bizobject from the grid datasource
				bizObjectKey=Util.GetBizObjectLocaleKey(value);
				//Everything in here is as per BRAND NEW ROW USER (this form has no save/reload capability)
				if(bizObjectKey==A.W.A(78144))//serial object, no in savable interests, use the object right
						securityLevel=(SecurityLevelTypes)AyaBizUtils.Right(RootObjectTypes.PartSerial);
					else if(bizObjectKey==A.W.A(78195))
					securityLevel=(SecurityLevelTypes)AyaBizUtils.Right(RootObjectTypes.PartWarehouse);
				else
					securityLevel=(SecurityLevelTypes)AyaBizUtils.Right(A.W.A(78252)+bizObjectKey.Substring(0,bizObjectKey.IndexOf(A.W.A(78267))));
				//Turn off printing if insufficient rights
				if(AyaBizUtils.Right(A.W.A(8012))<2)
					toolbarsManager.Tools[A.W.A(4691)].SharedProps.Visible=false;
				else
				{
					toolbarsManager.Tools[A.W.A(4691)].SharedProps.Visible=true;
					Util.ReportFillList(toolbarsManager.Tools[A.W.A(5176)],bizObjectKey,"");
				}

				this.Text=Util._ControlText.GetLocalizedText(bizObjectKey);

				//Load saved grid layout profile if any
				//load any saved column layout for this grid
				Util.FetchGridLayout(bizObjectKey,"",grid);
	
				//**************GRIDS**************
				//test to see if here is a custom color field
				if(((UltraGridBase)grid).DisplayLayout.Bands[0].Columns.Exists(A.W.A(78270)))
				{
					// The stored ARGB integer column is hidden and a Color-typed column shows it;
					// edits to the Color cell are copied back into this integer column by
					// grid_CellChange, so colorArgbColumn must be set before GenerateColorColumn
					// runs.
					colorArgbColumn=A.W.A(78270);
					if(!((UltraGridBase)grid).DisplayLayout.Bands[0].Columns.Exists(A.W.A(78050)))
					{
						((UltraGridBase)grid).DisplayLayout.Bands[0].Columns[A.W.A(78270)].Hidden=true;//make int field invisible
						GenerateColorColumn(true);
					}else
						GenerateColorColumn(false);
				}

				//test for another possibility
				if(((UltraGridBase)grid).DisplayLayout.Bands[0].Columns.Exists(A.W.A(78281)))
				{
					// If both integer colour columns exist, this second check wins and
					// colorArgbColumn ends up pointing here, so only this one is kept in sync with
					// the Color column.
					colorArgbColumn=A.W.A(78281);
					if(!((UltraGridBase)grid).DisplayLayout.Bands[0].Columns.Exists(A.W.A(78050)))
					{
						((UltraGridBase)grid).DisplayLayout.Bands[0].Columns[A.W.A(78281)].Hidden=true;//make int field invisible
						GenerateColorColumn(true);
					}else
						GenerateColorColumn(false);
				}
				//if there's a multiline comment field, make editable
				if(((UltraGridBase)grid).DisplayLayout.Bands[0].Columns.Exists(A.W.A(8544)))
				{
					((UltraGridBase)grid).DisplayLayout.Bands[0].Columns[A.W.A(8544)].CellMultiLine=DefaultableBoolean.True;
					((UltraGridBase)grid).DisplayLayout.Bands[0].Columns[A.W.A(8544)].VertScrollBar=true;
					((UltraGridBase)grid).DisplayLayout.Bands[0].Columns[A.W.A(8544)].AutoSizeEdit=DefaultableBoolean.True;
				}
				//Populate stock location drop down if exists
				if(((UltraGridBase)grid).DisplayLayout.Bands[0].Columns.Exists(A.W.A(8786)))
					PopulateStockLocationList();
				//**************GRIDS**************

				//Pre-localize any NV list fields
				Util.GridPreLocalize(bizObjectKey.Substring(0,bizObjectKey.IndexOf(A.W.A(78267))), ((UltraGridBase)grid).DisplayLayout.Bands[0]);

				//localize grid
				Util.LocalizeGrid(grid);

				//rename the color column appropriately for user
				if(((UltraGridBase)grid).DisplayLayout.Bands[0].Columns.Exists(A.W.A(78050)))
					((UltraGridBase)grid).DisplayLayout.Bands[0].Columns[A.W.A(78050)].Header.Caption=Util._ControlText.GetLocalizedText(A.W.A(78073));

				Util.SetTextColumnsNullable(grid);

				

				//After all changes to grid setup and localization are complete:
				//Update pos on the selected row (needs to be done after Generatecolorcolumn runs or the appropriate row won't get selected)
				if(selectedRecordID!=System.Guid.Empty )//Only for saved objects
				{
					if(((UltraGridBase)grid).DisplayLayout.Bands[0].Columns.Exists(A.W.A(9769)))
					{
						foreach(UltraGridRow ugr in grid.Rows)
						{
							// Every row with a matching id is selected; the id cell must hold a
							// Guid or the cast throws.
							if((System.Guid)ugr.Cells[A.W.A(9769)].Value==selectedRecordID)
							{
								//if row found, set it to selected
								ugr.Selected = true;
							}
						}
					}
				}

			}//eof DataSource



		}//eof property GridDataSource

		private void grid_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
		{
			Util.GridShowBrokenRulesErrorIcons(e);
		}
		private void grid_MouseEnterElement(object sender, Infragistics.Win.UIElementEventArgs e)
		{
			Util.GridShowBrokenRulesToolTip(e,toolTip);
		}

		#endregion Properties 

		private ToolTip toolTip=new ToolTip();

		#region Post deletion save
		private void grid_AfterRowsDeleted(object sender, EventArgs e)
		{
			//Note that when user closes the grid with context buttons individual record updates can fail and they can be
			//warned via standard methods, this last save just pickes up anything left over - usually just deleted rows that arn't saved.

			((UltraGridBase)grid).UpdateData();
			try
			{
				if(((BusinessCollectionBase)grid.DataSource).IsSavable)
				{
					changesMade=true;
					((UltraGridBase)grid).DataSource=((BusinessCollectionBase)grid.DataSource).Save();
				}
			}catch(Exception ex)
			{
				Util.ReportSQLError(ex);
				// After a failed save the form closes straight away, and this flag stops Closing
				// from saving again or asking about broken rules.
				closeWithoutPrompt=true;
				Close();
			}

			
		}//end after rows are deleted
		#endregion

		#region toolbar clicks, print etc. 

		private void toolbarsManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			if (e.Tool.Key == A.W.A(5176))
			{
				Util.ReportHandleToolClick(e.Tool, bizObjectKey, grid.DataSource); 
				//Refresh the tool listing in case this one is new
				Util.ReportFillList(toolbarsManager.Tools[A.W.A(5176)],bizObjectKey,"");
			}
		}


		#endregion
	
		#region Grid Events 
		private void grid_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
		{
			if(e.Cell.Column.Key==A.W.A(37621))
			{
				// Deleting the row raises AfterRowsDeleted, which saves at once; the wait cursor
				// covers that save.
				System.Windows.Forms.Cursor.Current=System.Windows.Forms.Cursors.WaitCursor;
				((UltraGridBase)grid).DisplayLayout.ActiveRow.Delete();
			}
		}
		#endregion
	}//eof class
}//eof namespace
