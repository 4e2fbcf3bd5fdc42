using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Infragistics.Win.UltraWinGrid;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
	public class UnitMeterReadingForm : System.Windows.Forms.Form
	{
      private Guid _UnitID=Guid.Empty;
      private Guid _WorkorderItemID = Guid.Empty;



      public Guid UnitID
      {
         set { _UnitID=value; }
      }
      public Guid WorkorderItemID
      {
         set { _WorkorderItemID=value; }
      }
	  
    

      public UnitMeterReadingForm():base()
		{
         //This call is required by the Windows Form Designer.
         InitializeComponent();
		}

		 protected override void Dispose(bool disposing) 
		{
			if (disposing) 
			{
				if(components!=null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);

		}

      private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
      private System.Windows.Forms.Panel ultraPanel1;
      private Infragistics.Win.UltraWinGrid.UltraGrid gridMain;
      private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_1;
      private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_0;
      private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_3;
      private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_2;
      private System.Windows.Forms.HelpProvider helpProvider1;
      private Infragistics.Win.UIElement lastElementClicked;
      private System.ComponentModel.IContainer components;

      private void InitializeComponent()
      {
         this.components=new System.ComponentModel.Container();
         Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1=new Infragistics.Win.UltraWinToolbars.UltraToolbar(global::A.W.A(135883));
         Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1=new Infragistics.Win.UltraWinToolbars.PopupMenuTool(global::A.W.A(4691));
         Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5=new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(90893));
         Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6=new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(19583));
         Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2=new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(90893));
         Infragistics.Win.Appearance appearance11=new Infragistics.Win.Appearance();
         Infragistics.Win.Appearance appearance23=new Infragistics.Win.Appearance();
         Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3=new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(19583));
         Infragistics.Win.Appearance appearance20=new Infragistics.Win.Appearance();
         Infragistics.Win.Appearance appearance22=new Infragistics.Win.Appearance();
         Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2=new Infragistics.Win.UltraWinToolbars.PopupMenuTool(global::A.W.A(4691));
         Infragistics.Win.Appearance appearance25=new Infragistics.Win.Appearance();
         Infragistics.Win.Appearance appearance19=new Infragistics.Win.Appearance();
         Infragistics.Win.UltraWinToolbars.ListTool listTool1=new Infragistics.Win.UltraWinToolbars.ListTool(global::A.W.A(5176));
         Infragistics.Win.UltraWinToolbars.ListTool listTool2=new Infragistics.Win.UltraWinToolbars.ListTool(global::A.W.A(5176));
         this.ultraToolbarsManager1=new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
         this.ultraPanel1=new System.Windows.Forms.Panel();
         this.gridMain=new Infragistics.Win.UltraWinGrid.UltraGrid();
         this._UltraToolbarsDockArea_1=new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
         this._UltraToolbarsDockArea_0=new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
         this._UltraToolbarsDockArea_3=new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
         this._UltraToolbarsDockArea_2=new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
         this.helpProvider1=new System.Windows.Forms.HelpProvider();
         ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
         this.ultraPanel1.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize)(this.gridMain)).BeginInit();
         this.SuspendLayout();
         // 
         // ultraToolbarsManager1
         // 
         this.ultraToolbarsManager1.DesignerFlags=1;
         this.ultraToolbarsManager1.DockWithinContainer=this;
         this.ultraToolbarsManager1.DockWithinContainerBaseType=typeof(System.Windows.Forms.Form);
         this.ultraToolbarsManager1.MdiMergeable=false;
         this.ultraToolbarsManager1.ShowFullMenusDelay=500;
         ultraToolbar1.DockedColumn=0;
         ultraToolbar1.DockedRow=0;
         ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
                                                                                                    popupMenuTool1,
                                                                                                    buttonTool5,
                                                                                                    buttonTool6});
         ultraToolbar1.Text=global::A.W.A(135883);
         this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
                                                                                           ultraToolbar1});
         this.ultraToolbarsManager1.ToolbarSettings.AllowCustomize=Infragistics.Win.DefaultableBoolean.False;
         this.ultraToolbarsManager1.ToolbarSettings.AllowFloating=Infragistics.Win.DefaultableBoolean.False;
         this.ultraToolbarsManager1.ToolbarSettings.AllowHiding=Infragistics.Win.DefaultableBoolean.False;
         appearance11.Image=global::A.B.New32;
         buttonTool2.SharedPropsInternal.AppearancesLarge.Appearance=appearance11;
         appearance23.Image=global::A.B.New16;
         buttonTool2.SharedPropsInternal.AppearancesSmall.Appearance=appearance23;
         buttonTool2.SharedPropsInternal.Caption=global::A.W.A(90893);
         buttonTool2.SharedPropsInternal.DisplayStyle=Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
         appearance20.Image=global::A.B.Refresh32;
         buttonTool3.SharedPropsInternal.AppearancesLarge.Appearance=appearance20;
         appearance22.Image=global::A.B.Refresh16;
         buttonTool3.SharedPropsInternal.AppearancesSmall.Appearance=appearance22;
         buttonTool3.SharedPropsInternal.Caption=global::A.W.A(19583);
         buttonTool3.SharedPropsInternal.DisplayStyle=Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
         appearance25.Image=global::A.B.Print32;
         popupMenuTool2.SharedPropsInternal.AppearancesLarge.Appearance=appearance25;
         appearance19.Image=global::A.B.Print16;
         popupMenuTool2.SharedPropsInternal.AppearancesSmall.Appearance=appearance19;
         popupMenuTool2.SharedPropsInternal.Caption=global::A.W.A(4691);
         popupMenuTool2.SharedPropsInternal.DisplayStyle=Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnRight;
         popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
                                                                                          listTool1});
         listTool2.DisplayCheckmark=false;
         listTool2.SharedPropsInternal.Caption=global::A.W.A(5176);
         this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
                                                                                     buttonTool2,
                                                                                     buttonTool3,
                                                                                     popupMenuTool2,
                                                                                     listTool2});
         this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager1_ToolClick);
         // 
         // ultraPanel1
         // 
         this.ultraPanel1.Controls.Add(this.gridMain);
         this.ultraPanel1.Cursor=System.Windows.Forms.Cursors.Default;
         this.ultraPanel1.Dock=System.Windows.Forms.DockStyle.Fill;
         this.ultraPanel1.Location=new System.Drawing.Point(0,26);
         this.ultraPanel1.Name=global::A.W.A(141457);
         this.ultraPanel1.Size=new System.Drawing.Size(504,299);
         this.ultraPanel1.TabIndex=0;
         // 
         // gridMain
         // 
         this.gridMain.Cursor=System.Windows.Forms.Cursors.Default;
         this.gridMain.DisplayLayout.Override.AllowAddNew=Infragistics.Win.UltraWinGrid.AllowAddNew.No;
         this.gridMain.DisplayLayout.Override.AllowDelete=Infragistics.Win.DefaultableBoolean.False;
         this.gridMain.DisplayLayout.Override.AllowUpdate=Infragistics.Win.DefaultableBoolean.False;
         this.gridMain.DisplayLayout.Override.RowSelectors=Infragistics.Win.DefaultableBoolean.False;
         this.gridMain.Dock=System.Windows.Forms.DockStyle.Fill;
         this.gridMain.ClickCellButton+=new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gridMain_ClickCellButton);
         this.gridMain.Location=new System.Drawing.Point(0,0);
         this.gridMain.Name=global::A.W.A(9303);
         this.gridMain.Size=new System.Drawing.Size(504,299);
         this.gridMain.TabIndex=0;
         this.gridMain.BeforeSortChange+=new Infragistics.Win.UltraWinGrid.BeforeSortChangeEventHandler(this.gridMain_BeforeSortChange);
         this.gridMain.AfterColPosChanged+=new Infragistics.Win.UltraWinGrid.AfterColPosChangedEventHandler(this.gridMain_AfterColPosChanged);
         this.gridMain.BeforeRowFilterChanged+=new Infragistics.Win.UltraWinGrid.BeforeRowFilterChangedEventHandler(this.gridMain_BeforeRowFilterChanged);
         this.gridMain.AfterRowFilterChanged+=new Infragistics.Win.UltraWinGrid.AfterRowFilterChangedEventHandler(this.gridMain_AfterRowFilterChanged);
         this.gridMain.BeforeRowFilterDropDown+=new Infragistics.Win.UltraWinGrid.BeforeRowFilterDropDownEventHandler(this.gridMain_BeforeRowFilterDropDown);
         this.gridMain.KeyUp+=new System.Windows.Forms.KeyEventHandler(this.gridMain_KeyUp);
         this.gridMain.MouseDown+=new System.Windows.Forms.MouseEventHandler(this.gridMain_MouseDown);
         // 
         // _UltraToolbarsDockArea_1
         // 
         this._UltraToolbarsDockArea_1.AccessibleRole=System.Windows.Forms.AccessibleRole.Grouping;
         this._UltraToolbarsDockArea_1.BackColor=System.Drawing.SystemColors.Control;
         this._UltraToolbarsDockArea_1.DockedPosition=Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
         this._UltraToolbarsDockArea_1.ForeColor=System.Drawing.SystemColors.ControlText;
         this._UltraToolbarsDockArea_1.Location=new System.Drawing.Point(0,26);
         this._UltraToolbarsDockArea_1.Name=global::A.W.A(141520);
         this._UltraToolbarsDockArea_1.Size=new System.Drawing.Size(0,299);
         this._UltraToolbarsDockArea_1.ToolbarsManager=this.ultraToolbarsManager1;
         // 
         // _UltraToolbarsDockArea_0
         // 
         this._UltraToolbarsDockArea_0.AccessibleRole=System.Windows.Forms.AccessibleRole.Grouping;
         this._UltraToolbarsDockArea_0.BackColor=System.Drawing.SystemColors.Control;
         this._UltraToolbarsDockArea_0.DockedPosition=Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
         this._UltraToolbarsDockArea_0.ForeColor=System.Drawing.SystemColors.ControlText;
         this._UltraToolbarsDockArea_0.Location=new System.Drawing.Point(504,26);
         this._UltraToolbarsDockArea_0.Name=global::A.W.A(141611);
         this._UltraToolbarsDockArea_0.Size=new System.Drawing.Size(0,299);
         this._UltraToolbarsDockArea_0.ToolbarsManager=this.ultraToolbarsManager1;
         // 
         // _UltraToolbarsDockArea_3
         // 
         this._UltraToolbarsDockArea_3.AccessibleRole=System.Windows.Forms.AccessibleRole.Grouping;
         this._UltraToolbarsDockArea_3.BackColor=System.Drawing.SystemColors.Control;
         this._UltraToolbarsDockArea_3.DockedPosition=Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
         this._UltraToolbarsDockArea_3.ForeColor=System.Drawing.SystemColors.ControlText;
         this._UltraToolbarsDockArea_3.Location=new System.Drawing.Point(0,0);
         this._UltraToolbarsDockArea_3.Name=global::A.W.A(141704);
         this._UltraToolbarsDockArea_3.Size=new System.Drawing.Size(504,26);
         this._UltraToolbarsDockArea_3.ToolbarsManager=this.ultraToolbarsManager1;
         // 
         // _UltraToolbarsDockArea_2
         // 
         this._UltraToolbarsDockArea_2.AccessibleRole=System.Windows.Forms.AccessibleRole.Grouping;
         this._UltraToolbarsDockArea_2.BackColor=System.Drawing.SystemColors.Control;
         this._UltraToolbarsDockArea_2.DockedPosition=Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
         this._UltraToolbarsDockArea_2.ForeColor=System.Drawing.SystemColors.ControlText;
         this._UltraToolbarsDockArea_2.Location=new System.Drawing.Point(0,325);
         this._UltraToolbarsDockArea_2.Name=global::A.W.A(141793);
         this._UltraToolbarsDockArea_2.Size=new System.Drawing.Size(504,0);
         this._UltraToolbarsDockArea_2.ToolbarsManager=this.ultraToolbarsManager1;
         // 
         // UnitMeterReadingForm
         // 
         this.AutoScaleBaseSize=new System.Drawing.Size(6,15);
         this.ClientSize=new System.Drawing.Size(504,325);
         this.Controls.Add(this.ultraPanel1);
         this.Controls.Add(this._UltraToolbarsDockArea_1);
         this.Controls.Add(this._UltraToolbarsDockArea_0);
         this.Controls.Add(this._UltraToolbarsDockArea_2);
         this.Controls.Add(this._UltraToolbarsDockArea_3);
         this.helpProvider1.SetHelpKeyword(this,"");
         this.helpProvider1.SetHelpNavigator(this,System.Windows.Forms.HelpNavigator.Topic);
         this.Name=global::A.W.A(141888);
         this.helpProvider1.SetShowHelp(this,true);
         this.ShowInTaskbar=false;
         this.StartPosition=System.Windows.Forms.FormStartPosition.CenterScreen;
         this.Text=global::A.W.A(140673);
         this.Closing+=new System.ComponentModel.CancelEventHandler(this.UnitMeterReadingForm_Closing);
         this.Load+=new System.EventHandler(this.UnitMeterReadingForm_Load);
         ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
         this.ultraPanel1.ResumeLayout(false);
         ((System.ComponentModel.ISupportInitialize)(this.gridMain)).EndInit();
         this.ResumeLayout(false);

      }

      #region Form Load
      //Load
      private void UnitMeterReadingForm_Load(object sender, EventArgs e)
		{

         //Help
         helpProvider1.HelpNamespace = Util.BaseHelpUrl + global::A.W.A(141929);


			//enable controls according to user rights
				((Infragistics.Win.UltraWinToolbars.ButtonTool)ultraToolbarsManager1.Tools[global::A.W.A(90893)]).SharedProps.Visible=AyaBizUtils.Right(global::A.W.A(141974))>2;
			

			Cursor.Current=Cursors.WaitCursor;

			//----------------------set the window icon------------------------
		   this.Visible=false;  //to keep loads from being to noticeable to user
		   this.Icon=global::A.B.UnitMeterReading16icon;
			//Check to see if user has rights and display appropriate message and close if not
			if(AyaBizUtils.Right(global::A.W.A(141974))<2)
			{
				
				DialogResult ans=MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText(global::A.W.A(7897)),Util._ControlText.GetLocalizedText(global::A.W.A(142021))));
				Close();
				return;
			}
			//List item grid
         gridMain.DataSource=UnitMeterReadingList.GetEmptyList();
			//List grid layout
			Util.FetchGridLayout(global::A.W.A(142058),"",gridMain);
			Util.PrepareGrid(gridMain);
			gridMain.DisplayLayout.Override.AllowRowFiltering=Infragistics.Win.DefaultableBoolean.True;
			RefreshList(false);
			gridMain.DisplayLayout.Bands[0].Columns[global::A.W.A(142091)].Style=Infragistics.Win.UltraWinGrid.ColumnStyle.Default;
			gridMain.DisplayLayout.Bands[0].Columns[global::A.W.A(142174)].Hidden=true;
			//'Make all columns activate only
			foreach(Infragistics.Win.UltraWinGrid.UltraGridColumn cl in gridMain.DisplayLayout.Bands[0].Columns)
			{cl.CellActivation=Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;}

			//Load and apply any saved customizations
			Util.LoadFormCustomization(global::A.W.A(142058),this,ultraToolbarsManager1,false);
			//Localize
			Util.Localize(this);
			Cursor.Current=Cursors.Default;
			//don't allow some function if user does not have right
			if(AyaBizUtils.Right(global::A.W.A(8012))<2)
			{
				((Infragistics.Win.UltraWinToolbars.PopupMenuTool)ultraToolbarsManager1.Tools[global::A.W.A(4691)]).SharedProps.Visible=false;
			}
			else
			{
				((Infragistics.Win.UltraWinToolbars.PopupMenuTool)ultraToolbarsManager1.Tools[global::A.W.A(4691)]).SharedProps.Visible=true;
				Util.ReportFillList(ultraToolbarsManager1.Tools[global::A.W.A(5176)],UnitMeterReadingList.ReportKey,"");
			}

			((Infragistics.Win.UltraWinToolbars.ButtonTool)ultraToolbarsManager1.Tools[global::A.W.A(90893)]).SharedProps.Visible=AyaBizUtils.Right(global::A.W.A(141974))>2;

			this.Visible=true;
		}
		#endregion


		#region Form Closing
		private void UnitMeterReadingForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			//Save grid layout
			Util.SaveGridLayout(global::A.W.A(142058),"","",gridMain);
			//save any form customizations
			Util.SaveFormCustomization(global::A.W.A(142058),this,ultraToolbarsManager1,false);


		}


		#endregion

		#region Grid Sorting and Filtering

		private void gridMain_BeforeRowFilterDropDown(object sender, Infragistics.Win.UltraWinGrid.BeforeRowFilterDropDownEventArgs e)
		{
			Util.SetCustomFilters(e);
		}

		private void gridMain_BeforeSortChange(object sender, Infragistics.Win.UltraWinGrid.BeforeSortChangeEventArgs e)
		{
			//'check to see if the sort is on a column other than the left most one
			if(e.SortedColumns[0].Key!=Util.GetLeftMostColumnInBand((gridMain.DisplayLayout.Bands[0])).Key)
			{
				//'cancel it
				e.Cancel=true;
				return;
			}
			gridMain.BeginUpdate();
			RefreshList(true);
		}

		private void gridMain_BeforeRowFilterChanged(object sender, Infragistics.Win.UltraWinGrid.BeforeRowFilterChangedEventArgs e)
		{
			gridMain.BeginUpdate();
			//reading the filter changes row.cell extender text so
			//so gotta erase all the rows so they don't get confused
			gridMain.DataSource=UnitMeterReadingList.GetEmptyList();
		}

		private void gridMain_AfterRowFilterChanged(object sender, Infragistics.Win.UltraWinGrid.AfterRowFilterChangedEventArgs e)
		{
			//'refresh list, sorting and filtering changed, load em up!
			RefreshList(false);
		}
		private void gridMain_AfterColPosChanged(object sender, Infragistics.Win.UltraWinGrid.AfterColPosChangedEventArgs e)
		{

			if(e.PosChanged==Infragistics.Win.UltraWinGrid.PosChanged.Moved)
			{
				gridMain.BeginUpdate();
				Util.HandleColPosChanged(gridMain);
				RefreshList(false);
			}
		}

		//'Refresh list
		private void RefreshList(bool SortAndFilterChangedOnly)
		{
			Cursor.Current=Cursors.WaitCursor;
         bool bIsFiltered=false;
         gridMain.DataSource=UnitMeterReadingList.GetList(_UnitID,Util.GetGridSortAndFilterXML(gridMain.DisplayLayout.Bands[0],SortAndFilterChangedOnly,ref bIsFiltered));
			//finally mark the grid's caption according to the number of
			//items returned for the result
			this.gridMain.Text=Util._ControlText.GetLocalizedText(global::A.W.A(142231)) + global::A.W.A(54417) + gridMain.Rows.FilteredInRowCount.ToString() + global::A.W.A(355);

			//'mark the grid if it is filtered
			Util.SetGridFilteredStyle(gridMain,bIsFiltered);


			gridMain.EndUpdate();
			Cursor.Current=Cursors.Default;
		}

        private void gridMain_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{

			lastElementClicked=gridMain.DisplayLayout.UIElement.ElementFromPoint(new System.Drawing.Point(e.X,e.Y));
			//if it was a right click then handle different
			if(e.Button==MouseButtons.Right)
			{
				GridNameValueCellItem AACellValue=Util.NameValueButtonRightClicked(gridMain,e);
				if((AACellValue!=null))
				{
					bool shown=Util.DisplayObjectContextMenu(AACellValue.RootObjectType,AACellValue.Value,this);
					return;
				}
				//just a right click, check for column selector/editor request
				UltraGridBand AACol=Util.BandRightClicked(gridMain,e);
				if((AACol!=null))
				{
					UtilGridColumnSelector fSel=new UtilGridColumnSelector();
               fSel.HideColumns.Add(global::A.W.A(142174),0);
					fSel.BandToEdit=AACol;
					DialogResult dr=fSel.ShowDialog(this);
				}
			}
		}


	   #endregion


	   #region Grid events
		//Open link click
		private void gridMain_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
		{
			OpenLink((GridNameValueCellItem)e.Cell.Value,e.Cell.Row.Index);
		}
		//open using space bar
		private void gridMain_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if(e.KeyCode==Keys.Space || e.KeyCode==Keys.Return)
			{
				UltraGridCell aCell=gridMain.ActiveCell;
				if((aCell!=null))
				{
					if(aCell.Value.GetType().ToString()==global::A.W.A(116122))
					{
						e.Handled=true;
						OpenLink((GridNameValueCellItem)aCell.Value,aCell.Row.Index);
					}
				}
			}
		}
   
		//'This is the function that opens a destination link for an item in the
		//'grid that contains a nameValueclass
      private void OpenLink(GridNameValueCellItem cellItem,int rowIndex)
		{
			//'make sure it's valid
			if((cellItem!=null))
			{
				if(cellItem.Value==Guid.Empty || cellItem.RootObjectType==RootObjectTypes.Unit)
				{
					return;
				}
			}
			else
			{return;}

			//'find the workorder guid for this record since that's what you always
			//'need to open, additionally you need the workorderItem id, and the subitem id
			Workorder anWorkorder=null;
			Guid CategoryPartWorkorderItemID=Guid.Empty;
			switch (cellItem.RootObjectType)
			{
				case RootObjectTypes.WorkorderItemLabor:
					anWorkorder=Workorder.GetWorkorderByRelative(RootObjectTypes.WorkorderItemLabor,cellItem.Value);
					//iterate to find wkitemID
					foreach(WorkorderItem wi in anWorkorder.WorkorderItems)
					{
						if(CategoryPartWorkorderItemID!=Guid.Empty){break;}
						foreach (WorkorderItemLabor anItem in wi.Labors)
						{
							if (anItem.ID==cellItem.Value)
							{
								CategoryPartWorkorderItemID=wi.ID;
								break;
							}
						}
					}
					break;
				case RootObjectTypes.WorkorderItemTravel:
                anWorkorder=Workorder.GetWorkorderByRelative(RootObjectTypes.WorkorderItemTravel,cellItem.Value);
					//iterate to find wkitemID
					foreach(WorkorderItem wi in anWorkorder.WorkorderItems)
					{
						if(CategoryPartWorkorderItemID!=Guid.Empty){break;}
						foreach (WorkorderItemTravel anItem in wi.Travels)
						{
							if (anItem.ID==cellItem.Value)
							{CategoryPartWorkorderItemID=wi.ID;break;}
						}
					}
					break;
			}
			if(anWorkorder==null)
			{throw new System.Exception(global::A.W.A(142286) + cellItem.RootObjectType.ToString() + global::A.W.A(137168) + cellItem.Value.ToString() );}
				WorkorderForm f=Util.GetWorkorderForm(anWorkorder.ID);

			if(f.WorkorderToEdit==null)
			{
				f.WorkorderToEdit=anWorkorder;
				f.GoTo=cellItem.RootObjectType;
				f.GoToWorkorderItemID=CategoryPartWorkorderItemID;
				f.GoToWorkorderItemSubItemID=cellItem.Value;
			}
			f.Show();

		}

	   #endregion


	   #region Toolbars
		//Toolbar handler
		private void ultraToolbarsManager1_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			string toolKey=e.Tool.Key;
			if(toolKey==global::A.W.A(90893)) //'add
			{
					UnitMeterReadingAddRecord aEdit=new UnitMeterReadingAddRecord();
					UnitMeterReading anItem=UnitMeterReading.NewItem();
					anItem.UnitID=_UnitID;
					anItem.WorkorderItemID=_WorkorderItemID;
					aEdit.UnitMeterReadingToEdit=anItem;
					DialogResult dr=aEdit.ShowDialog();
					if(dr==DialogResult.OK)
					{
						RefreshList(false);							
					}
			}
			else if(toolKey==global::A.W.A(19583)) //Refresh
			{
					gridMain.BeginUpdate();
					RefreshList(false);
			}
			else if(toolKey==global::A.W.A(5176)) //'print
			{
					Util.ReportHandleToolClick(e.Tool,UnitMeterReadingList.ReportKey,gridMain.DataSource);
					//reload the report submenu because we sorted and  filtered users may need to see the effect
					Util.ReportFillList(ultraToolbarsManager1.Tools[global::A.W.A(5176)],UnitMeterReadingList.ReportKey,"");
			}
		}

	   #endregion

   }
}
