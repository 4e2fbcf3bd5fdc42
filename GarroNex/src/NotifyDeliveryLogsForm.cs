using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using Infragistics.Win;
using GARRATO.GarroNex.BLL;
using GARRATO.WinForm.Controls;

namespace GarroNex
{
    /// <summary>
    /// Read only list of notification delivery log entries
    /// </summary>

    public partial class NotifyDeliveryLogsForm : System.Windows.Forms.Form
	{
		#region Construction and Destruction

        /// <summary>
        /// Default constructor
        /// </summary>
        public NotifyDeliveryLogsForm()
		{
			InitializeComponent();
		}

        /// <summary>
        /// Clean up code
        /// </summary>
        /// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			if(disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#endregion

		//var
		bool _AdminMode = false;
		bool _IsDirty = false;

		public bool AdminMode
		{
			set
			{
				// A reload is only flagged when the mode actually changes. Setting the same value
				// again leaves the list untouched, and the reload itself waits until the form
				// becomes visible.
				if (_AdminMode != value)
				{
					_AdminMode = value;
					_IsDirty = true;
				}
			}
		}

        /// <summary>
        /// component initialize
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void NotifyDeliveryLogsForm_Load(object sender, System.EventArgs e)
        {
            //fetch default user style if exists

            Util.LoadFormCustomization(Name, this,
                contextualContextMenu, true);

            //fetch user grid style for this form
            ugData.DataSource = NotifyDeliveryLogList.GetEmptyList();
            Util.FetchGridLayout("NotifyDeliveryLogs", "", ugData);
            // A saved layout may lack the localized type column. It is added here because
            // InitializeRow writes into it for every row and the caption below indexes it.
            if (!ugData.DisplayLayout.Bands[0].Columns.Exists("NDMTYPE_TL"))
            {
                Infragistics.Win.UltraWinGrid.UltraGridColumn col = ugData.DisplayLayout.Bands[0].Columns.Add("NDMTYPE_TL");
            }

            ugData.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;                                  
            ugData.DisplayLayout.Bands[0].Override.RowSelectors = DefaultableBoolean.False;            
            ugData.DisplayLayout.CaptionAppearance.TextHAlign = HAlign.Left;
            // The raw type key is hidden; only its localized copy in NDMTYPE_TL is meant to be
            // seen.
            ugData.DisplayLayout.Bands[0].Columns["LT_NotifyDeliveryLog_Label_EventKey"].Hidden = true;
            ugData.DisplayLayout.Bands[0].Columns["NDMTYPE_TL"].Header.Caption = Util._ControlText.GetLocalizedText("PropertyNHotQueMessageType");
            ugData.DisplayLayout.Override.AllowRowFiltering = DefaultableBoolean.True;
            ugData.DisplayLayout.Bands[0].Columns["LT_NotifyDeliveryLog_Label_ErrorMessage"].CellMultiLine = DefaultableBoolean.True;
            ugData.DisplayLayout.Bands[0].Columns["LT_NotifyDeliveryLog_Label_ErrorMessage"].AutoSizeEdit = DefaultableBoolean.True;   
            ugData.DisplayLayout.Bands[0].Columns["LT_NotifyDeliveryLog_Label_ErrorMessage"].VertScrollBar = true;
            ugData.DisplayLayout.Bands[0].Columns["LT_NotifyDeliveryLog_Label_DeliveryDate"].EditorComponent = gdtpDateEdit;

            AddUltraGridValueList();

            Util.Localize(this);
            Load_Data(false);

            //no editing allowed on the grid this is read only grid so use the cell activation as 
            //NoEdit to prevent the cells from being editable
            foreach (Infragistics.Win.UltraWinGrid.UltraGridColumn col in ugData.DisplayLayout.Bands[0].Columns)
            {
                // This runs after the data load, so every column, including NDMTYPE_TL, is locked
                // against editing.
                col.CellActivation = Activation.NoEdit;
            }

            //hide print if unable to print
            if (AyaBizUtils.Right("Object.Report") < 2)
            {   //limited but not print
                contextualContextMenu.Tools["printt"].SharedProps.Visible = false;
            }
            else
            {   //admin full print
                contextualContextMenu.Tools["printt"].SharedProps.Visible = true;

                Util.ReportFillList((ListTool)contextualContextMenu.Tools["repbx"],
                    NotifyDeliveryLogList.ReportKey,
                    string.Empty);
            }

            Util.GridStyler(ugData);

		}//eoe

        /// <summary>
        /// saving grid layout
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void NotifyDeliveryLogsForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // The grid layout and selected row are saved under the same key that Load reads back.
            Util.SaveGridLayout("NotifyDeliveryLogs", "", "NotifyDeliveryLogsSelectedRow", ugData);
        }//eoe

        /// <summary>
        /// apply custom filters to the filter drop down
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void GridAfter_Caption_Visible(object sender, Infragistics.Win.UltraWinGrid.BeforeRowFilterDropDownEventArgs e)
        {
            Util.SetCustomFilters(e);
        }//eoe

        private void UltraGrid1_BeforeRowFilterChanged(object sender, Infragistics.Win.UltraWinGrid.BeforeRowFilterChangedEventArgs e)
        {
        }//eoe

        private void GridAfterRowFilterChanged(object sender, Infragistics.Win.UltraWinGrid.AfterRowFilterChangedEventArgs e)
        {
        }//eoe


        //React to the Change of Position Column in Grid.
        private void GridAfterColPosChanged(object sender, Infragistics.Win.UltraWinGrid.AfterColPosChangedEventArgs e)
        {
        }//eoe

		/// <summary>
        /// Load the list data
		/// </summary>
		private void Load_Data(bool ignoreDirrty)
		{
            Cursor.Current = Cursors.WaitCursor;
			//get list
            ugData.DataSource = NotifyDeliveryLogList.GetList(_AdminMode);
            // The caption count is rows passing the current filter, not the full list size.
            ugData.Text = Util._ControlText.GetLocalizedText("FormNotifySendList") +  " " + ugData.Rows.FilteredInRowCount.ToString() + " ";

            // The grid counts as filtered when fewer rows pass the filter than the list holds, for
            // example 40 shown out of 120.
            bool isFiltered = ugData.Rows.FilteredInRowCount < ((NotifyDeliveryLogList)ugData.DataSource).Count;
            Util.SetGridFilteredStyle(ugData, isFiltered);
			// This pairs with the BeginUpdate called by the refresh tool before it reloads.
			ugData.EndUpdate();
			Cursor.Current = Cursors.Default;
        }//eoe

        /// <summary>
        /// Initialize event for grid row to create custom cell values
        /// </summary>
        private void InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            // Each row fills the added column by localizing the event key cell, which is cast to
            // string. The key stays in its hidden column while users see the translated text.
            e.Row.Cells["NDMTYPE_TL"].Value = Util._ControlText.GetLocalizedText((string)e.Row.Cells["LT_NotifyDeliveryLog_Label_EventKey"].Value);
        }//eoe

        /// <summary>
        /// Create value list for the delivery method column
        /// </summary>
        private void AddUltraGridValueList()
        {
            // Clearing first keeps a repeated call from adding a second "NewStatus" list.
            ugData.DisplayLayout.ValueLists.Clear();
            Infragistics.Win.ValueList vlist = ugData.DisplayLayout.ValueLists.Add("NewStatus");
            vlist.ValueListItems.Add(NotifyDeliveryMethods.PopUp, Util._ControlText.GetLocalizedText("PrinterName"));
            vlist.ValueListItems.Add(NotifyDeliveryMethods.Memo, Util._ControlText.GetLocalizedText("NotifyQueueQueue"));
            vlist.ValueListItems.Add(NotifyDeliveryMethods.SMS, Util._ControlText.GetLocalizedText("NotifyQueueLarms"));
            vlist.ValueListItems.Add(NotifyDeliveryMethods.SMTP, Util._ControlText.GetLocalizedText("GlobalCommonEmail"));
            // The delivery method column shows the localized name of each delivery method instead of its stored
            // value.
            ugData.DisplayLayout.Bands[0].Columns["LT_O_NotifySubscriptionDelivery"].ValueList = ugData.DisplayLayout.ValueLists["NewStatus"];
            ugData.DisplayLayout.Bands[0].Columns["LT_O_NotifySubscriptionDelivery"].Style = ColumnStyle.DropDownValidate;
            ugData.DisplayLayout.Bands[0].Columns["LT_O_NotifySubscriptionDelivery"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;            
        }//eoe

        Infragistics.Win.UIElement _LastRightSelectedUIElement;

        /// <summary>
        /// Mouse Down
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void GridMouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // The element under the pointer is stored on every mouse button, not only the right
            // one.
            _LastRightSelectedUIElement = ugData.DisplayLayout.UIElement.ElementFromPoint(new System.Drawing.Point(e.X, e.Y));
            if (e.Button == MouseButtons.Right)
            {
                GridNameValueCellItem nameValueCell = Util.NameValueButtonRightClicked(ugData, e);
                if (nameValueCell != null)
                {
                    Util.DisplayObjectContextMenu(nameValueCell.RootObjectType, nameValueCell.Value, this);
                }
                else
                {
                    UltraGridBand band = Util.BandRightClicked(ugData, e);
                    if (band != null)
                    {
                        UtilGridColumnSelector t = new UtilGridColumnSelector();
                        //Ignore the following columns thru adding them to HideColumn Dictionary
                        t.HideColumns.Add("LT_NotifyDeliveryLog_Label_EventKey", 0);
                        t.BandToEdit = band;
                        System.Windows.Forms.DialogResult result = t.ShowDialog(this);
                    }
                }
            }
        }//eoe


        public UltraToolbarsManager ToolBar
		{
			get
			{
				// The toolbar is localized again each time it is read, so callers get current
				// captions.
				Util.Localize(contextualContextMenu);
				return contextualContextMenu;
			}
		}//eopl

        private void contextualContextMenu_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
	 	     {
                 // "copy" is the key of the tool with the refresh images; it reloads the list.
                 case "copy":
                     ugData.BeginUpdate();
                     Load_Data(false);
                     break;
                 case "repbx":
                     Util.ReportHandleToolClick(e.Tool, NotifyDeliveryLogList.ReportKey, ugData.DataSource);

                     // The report list is filled again after a report is handled so the menu
                     // reflects the current reports.
                     Util.ReportFillList((ListTool)contextualContextMenu.Tools["repbx"],
                         NotifyDeliveryLogList.ReportKey,
                         string.Empty);

                    break;    
             }//edn switch
        }//eoe


        private void NotifyDeliveryLogsForm_VisibleChanged(object sender, System.EventArgs e)
        {
            // The flag is cleared before reloading so the reload runs once per mode change, even
            // if showing the form fires this event again.
            if (_IsDirty && this.Visible)
            {
                _IsDirty = false;
                Load_Data(false);
            }
        }//eoe

        private void ServiceBusForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Form and toolbar customization is saved per form name, matching the load at startup.
            Util.SaveFormCustomization(Name, this, contextualContextMenu, true);
        }//eoe


	}//eoc
}//eons
