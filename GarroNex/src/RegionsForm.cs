/*
 * Shows the region list in a grid under a toolbar with New and Refresh tools, and saves and
 * restores its layout per form name. Load restores the saved layout, shows New only for users with
 * enough rights, then loads the list and turns the name column into buttons. A name cell opens its
 * record on a button click, on Space or Enter, or through a right-click context menu. After a
 * successful edit the list is reloaded and the same row index is reselected. The ToolBar property
 * hands the localized toolbar manager to outside code.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using log4net;
using GARRATO.GarroNex.BLL;

using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinEditors;


namespace GarroNex
{
	/// <summary>
	/// The form has no border and no control box, as set in InitializeComponent, so it offers no
	/// close button of its own.
	/// </summary>
	public class RegionsForm : System.Windows.Forms.Form
    {
        #region windows form designer family
        public RegionsForm()
		{
			InitializeComponent();
		}
		
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// disposing is true only for an explicit Dispose call, so the designer container and
			// its toolbar manager are released only then and not from a finalizer.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
            base.Dispose(disposing);
		}

        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGrid;

        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Bottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Top;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Replaced on every grid MouseDown by the layout element under the pointer, whichever
        /// button was pressed.
        /// </summary>
        private UIElement TheUIElement;

        #endregion
        #region initialize comopnents
        /// <summary>
        /// The tool keys "New" and "Refresh" created here are the same strings that Load looks up
        /// and MainToolbarClick switches on, so renaming one means changing all three places.
        /// BeginInit and SuspendLayout hold back grid and layout updates until every setting is
        /// applied.
        /// </summary>
        private void InitializeComponent()
        {
                this.components = new System.ComponentModel.Container();
                Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("File");
                Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("New");
                Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Refresh");
                Infragistics.Win.UltraWinToolbars.ButtonTool Refresh = new Infragistics.Win.UltraWinToolbars.ButtonTool("Refresh");
                Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
                Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
                Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("New");
                Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
                Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
                this.ultraGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
                this._UltraToolbarsDockArea_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
                this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
                this._UltraToolbarsDockArea_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
                this._UltraToolbarsDockArea_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
                this._UltraToolbarsDockArea_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
                ((System.ComponentModel.ISupportInitialize)(this.ultraGrid)).BeginInit();
                ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
                this.SuspendLayout();
                // 
                // ultraGrid
                // 
                this.ultraGrid.Cursor = System.Windows.Forms.Cursors.Hand;
                this.ultraGrid.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
                this.ultraGrid.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
                this.ultraGrid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
                this.ultraGrid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
                this.ultraGrid.Dock = System.Windows.Forms.DockStyle.Fill;
                this.ultraGrid.Location = new System.Drawing.Point(0, 26);
                this.ultraGrid.Name = "ultraGrid";
                this.ultraGrid.Size = new System.Drawing.Size(536, 499);
                this.ultraGrid.TabIndex = 1;
                this.ultraGrid.Text = "Multi column combo";
                this.ultraGrid.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.Grid_ClickCellButton);
                this.ultraGrid.KeyUp += new System.Windows.Forms.KeyEventHandler(this.Grid_KeyUp);
                this.ultraGrid.MouseDown += new System.Windows.Forms.MouseEventHandler(this.Grid_MouseDown);
                // 
                // _UltraToolbarsDockArea_Left
                // 
                this._UltraToolbarsDockArea_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
                this._UltraToolbarsDockArea_Left.BackColor = System.Drawing.SystemColors.Control;
                this._UltraToolbarsDockArea_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
                this._UltraToolbarsDockArea_Left.ForeColor = System.Drawing.SystemColors.ControlText;
                this._UltraToolbarsDockArea_Left.Location = new System.Drawing.Point(0, 26);
                this._UltraToolbarsDockArea_Left.Name = "_UltraToolbarsDockArea_Left";
                this._UltraToolbarsDockArea_Left.Size = new System.Drawing.Size(0, 499);
                this._UltraToolbarsDockArea_Left.ToolbarsManager = this.ultraToolbarsManager1;
                // 
                // ultraToolbarsManager1
                // 
                this.ultraToolbarsManager1.DesignerFlags = 1;
                this.ultraToolbarsManager1.DockWithinContainer = this;
                this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
                this.ultraToolbarsManager1.MdiMergeable = false;
                this.ultraToolbarsManager1.ShowFullMenusDelay = 500;
                ultraToolbar1.DockedColumn = 0;
                ultraToolbar1.DockedRow = 0;
                ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool19,
            buttonTool20});
                ultraToolbar1.Text = "File";
                this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
                this.ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
                this.ultraToolbarsManager1.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
                this.ultraToolbarsManager1.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
                appearance2.Image = global::GarroNex.Properties.Resources.Refresh32;
                Refresh.SharedPropsInternal.AppearancesLarge.Appearance = appearance2;
                appearance1.Image = global::GarroNex.Properties.Resources.Refresh16;
                Refresh.SharedPropsInternal.AppearancesSmall.Appearance = appearance1;
                Refresh.SharedPropsInternal.Caption = "Refresh";
                Refresh.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
                appearance3.Image = global::GarroNex.Properties.Resources.New32;
                buttonTool18.SharedPropsInternal.AppearancesLarge.Appearance = appearance3;
                appearance4.Image = global::GarroNex.Properties.Resources.New16;
                buttonTool18.SharedPropsInternal.AppearancesSmall.Appearance = appearance4;
                buttonTool18.SharedPropsInternal.Caption = "New";
                buttonTool18.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
                this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            Refresh,
            buttonTool18});
                this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.MainToolbarClick);
                // 
                // _UltraToolbarsDockArea_Right
                // 
                this._UltraToolbarsDockArea_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
                this._UltraToolbarsDockArea_Right.BackColor = System.Drawing.SystemColors.Control;
                this._UltraToolbarsDockArea_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
                this._UltraToolbarsDockArea_Right.ForeColor = System.Drawing.SystemColors.ControlText;
                this._UltraToolbarsDockArea_Right.Location = new System.Drawing.Point(536, 26);
                this._UltraToolbarsDockArea_Right.Name = "_UltraToolbarsDockArea_Right";
                this._UltraToolbarsDockArea_Right.Size = new System.Drawing.Size(0, 499);
                this._UltraToolbarsDockArea_Right.ToolbarsManager = this.ultraToolbarsManager1;
                // 
                // _UltraToolbarsDockArea_Bottom
                // 
                this._UltraToolbarsDockArea_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
                this._UltraToolbarsDockArea_Bottom.BackColor = System.Drawing.SystemColors.Control;
                this._UltraToolbarsDockArea_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
                this._UltraToolbarsDockArea_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
                this._UltraToolbarsDockArea_Bottom.Location = new System.Drawing.Point(0, 525);
                this._UltraToolbarsDockArea_Bottom.Name = "_UltraToolbarsDockArea_Bottom";
                this._UltraToolbarsDockArea_Bottom.Size = new System.Drawing.Size(536, 0);
                this._UltraToolbarsDockArea_Bottom.ToolbarsManager = this.ultraToolbarsManager1;
                // 
                // _UltraToolbarsDockArea_Top
                // 
                this._UltraToolbarsDockArea_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
                this._UltraToolbarsDockArea_Top.BackColor = System.Drawing.SystemColors.Control;
                this._UltraToolbarsDockArea_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
                this._UltraToolbarsDockArea_Top.ForeColor = System.Drawing.SystemColors.ControlText;
                this._UltraToolbarsDockArea_Top.Location = new System.Drawing.Point(0, 0);
                this._UltraToolbarsDockArea_Top.Name = "_UltraToolbarsDockArea_Top";
                this._UltraToolbarsDockArea_Top.Size = new System.Drawing.Size(536, 26);
                this._UltraToolbarsDockArea_Top.ToolbarsManager = this.ultraToolbarsManager1;
                // 
                // RegionsForm
                // 
                this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
                this.ClientSize = new System.Drawing.Size(536, 525);
                this.ControlBox = false;
                this.Controls.Add(this.ultraGrid);
                this.Controls.Add(this._UltraToolbarsDockArea_Left);
                this.Controls.Add(this._UltraToolbarsDockArea_Right);
                this.Controls.Add(this._UltraToolbarsDockArea_Bottom);
                this.Controls.Add(this._UltraToolbarsDockArea_Top);
                this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
                this.Name = "RegionsForm";
                this.Text = "RegionsForm";
                this.Closing += new System.ComponentModel.CancelEventHandler(this.RegionsForm_Closing);
                this.Load += new System.EventHandler(this.RegionsForm_Load);
                ((System.ComponentModel.ISupportInitialize)(this.ultraGrid)).EndInit();
                ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
                this.ResumeLayout(false);
        }
        #endregion
        #region events
        private void RegionsForm_Load(object sender, EventArgs e)
        {
            //apply saved customizations
            Util.LoadFormCustomization(this.Name, this, ultraToolbarsManager1, true);

            //Show or hide Add button per rights of user
            ultraToolbarsManager1.Tools["New"].SharedProps.Visible = (AyaBizUtils.Right("Object.Region") >= 3);


            //grid populate ==============
            ultraGrid.DataSource = RegionList.GetEmptyList();
            // This repeats the designer setting because the saved customization loaded above may
            // have changed it.
            ultraGrid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            ultraGrid.DisplayLayout.CaptionAppearance.TextHAlign = Infragistics.Win.HAlign.Left;


            Util.Localize(this);
            // This must come before the column setup below, because Bands[0] only has the
            // "LT_Region_Label_Name" column once a list is bound.
            RefreshGrid(false);



            //set style of grid
            ultraGrid.DisplayLayout.Bands[0].Columns["LT_Region_Label_Name"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;

            // Cells are read only. The buttons still fire ClickCellButton, and Enter or Space is
            // handled in Grid_KeyUp.
            foreach (UltraGridColumn ugc in ultraGrid.DisplayLayout.Bands[0].Columns)
            {
                ugc.CellActivation = Activation.NoEdit;
            }


            //now customize styles
            Util.GridStyler(ultraGrid);
        }
        private void RegionsForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // This saves the layout under the form name, the same key Load reads, so both must use
            // the same Name.
            Util.SaveFormCustomization(this.Name, this, ultraToolbarsManager1, true);
        }
        private void RefreshGrid(bool enableFilter)
        {
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

            bool textFilterApplied = false;

            // RefreshGrid is called with enableFilter false everywhere here, so a text filter
            // entered in the grid is never applied by this form; textFilterApplied reports back
            // whether the sort/filter XML included one.
            ultraGrid.DataSource = RegionList.GetList(Util.GetGridSortAndFilterXML(ultraGrid.DisplayLayout.Bands[0], enableFilter, ref textFilterApplied));
            // The caption is set again to the localized "RECORDS" text on every refresh.
            ultraGrid.Text = Util._ControlText.GetLocalizedText("RECORDS");

            // The filtered look is applied only when textFilterApplied came back true.
            Util.SetGridFilteredStyle(ultraGrid, textFilterApplied);

            // This EndUpdate pairs with the BeginUpdate that DoRefresh and DoNameValueButtonClick
            // call before RefreshGrid. The call from Load has no BeginUpdate, so any new caller
            // must bracket the refresh the same way.
            ultraGrid.EndUpdate();
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
        }

        private void Grid_MouseDown(object sender, MouseEventArgs e)
        {
            // Get pointer to the specific Infragistics control that was double(right) clicked:
            TheUIElement = ultraGrid.DisplayLayout.UIElement.ElementFromPoint(new System.Drawing.Point(e.X, e.Y));
            // Only the right button opens a menu. A left press just updates TheUIElement.
            if (e.Button == MouseButtons.Right)
            {
                //get the grid name value cell value if this was clicked
                GridNameValueCellItem gnv = Util.NameValueButtonRightClicked(ultraGrid, e);
                // gnv is null when the right click did not land on a name/value button cell, and
                // nothing happens then.
                if (gnv != null)
                {
                    Util.DisplayObjectContextMenu(gnv.RootObjectType, gnv.Value, this);
                }
            }
        }

        private void Grid_KeyUp(object sender, KeyEventArgs e)
        {
            // Only Space and Enter open the record, so keyboard use matches a button click.
            if (e.KeyCode == Keys.Space || e.KeyCode == Keys.Return)
            {
                UltraGridCell ugc = ultraGrid.ActiveCell;
                if (ugc != null)//they might press space when no cell selected
                {
                    //see if this is a name value pair cell in which case "run" object on space or enter
                    if (ugc.Value != null && ugc.Value.GetType().ToString() == "GARRATO.GarroNex.BLL.GridNameValueCellItem")
                    {
                        // Marking the key handled stops the grid from acting on the same key
                        // press.
                        e.Handled = true;
                        DoNameValueButtonClick((GridNameValueCellItem)ugc.Value, ugc.Row.Index);
                    }
                }
            }
        }

        private void Grid_ClickCellButton(object sender, CellEventArgs e)
        {
            // The cast assumes only name/value cells are button cells. A cell holding null reaches
            // the null check in DoNameValueButtonClick.
            DoNameValueButtonClick((GridNameValueCellItem)e.Cell.Value, e.Cell.Row.Index);
        }
        private void DoNameValueButtonClick(GridNameValueCellItem gnv, int RowIndex)
        {
            //edit the object that corresponds to this item

            if (gnv == null)
                return;
            // An empty id marks a cell with no record behind it, so there is nothing to open.
            if (gnv.Value == Guid.Empty)
                return;



            // EditRecord returning false leaves the grid as it is, with no reload.
            if (Util.EditRecord(gnv.RootObjectType, gnv.Value))
            {
                ultraGrid.BeginUpdate();
                // Rebuilding the list after a successful edit can reorder or drop rows, so the old
                // index is only reused when it is still in range. It may then point at a different
                // record.
                RefreshGrid(false);

                //re-select the grid row
                if (RowIndex < ultraGrid.Rows.Count)
                    ultraGrid.ActiveRow = ultraGrid.Rows[RowIndex];
            }
        }
        #endregion events
        #region Toolbar processing
        public UltraToolbarsManager ToolBar
        {
            get
            {
                // Localization runs on every get, so callers always receive the captions in the
                // current language.
                Util.Localize(ultraToolbarsManager1);
                return ultraToolbarsManager1;
            }
        }
        private void MainToolbarClick(object sender, ToolClickEventArgs e)
        {
            // Keys other than "New" and "Refresh" fall through and are ignored.
            switch (e.Tool.Key)
            {
                case "New":
                    DoAdd();
                    break;
                case "Refresh":
                    DoRefresh();
                    break;
            }
        }

        private void DoRefresh()
        {
            // This BeginUpdate is closed by the EndUpdate at the end of RefreshGrid.
            ultraGrid.BeginUpdate();
            RefreshGrid(false);
        }

        private void DoAdd()
        {
            RegionInfoForm df = new RegionInfoForm();
            // The dialog receives a fresh item from Region.NewItem rather than a record loaded
            // from the list.
            df.RegionToEdit = GARRATO.GarroNex.BLL.Region.NewItem();

            // ShowDialog cannot show a form as modal once it is already visible, so Visible is set
            // to false first.
            df.Visible = false;
            // The result is unused and the grid is not refreshed, so a region added here appears
            // only after Refresh.
            DialogResult result = df.ShowDialog();
        }
        #endregion

    }
}
