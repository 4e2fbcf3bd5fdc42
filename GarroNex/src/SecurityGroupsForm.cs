/*
 * Shows the security groups in a grid inside a borderless form with no control box, and lets the
 * user open a group or start a new one. Load restores the saved layout, shows the New button only
 * for a high enough right, binds an empty list so band 0 exists, localizes the form, and then
 * RefreshData binds the real list using the grid's sort settings. A button click, or Enter or
 * Space on a name-value cell, goes to EditRecord, which opens the record and reloads the list only
 * when something changed. The edit and toolbar paths call BeginUpdate before RefreshData, which
 * ends the update. The layout is saved again when the form closes.
 */
namespace GarroNex
{
	using System;
	using System.Drawing;
	using GARRATO.GarroNex.BLL;
	using System.Windows.Forms;
    using Infragistics.Win.UltraWinGrid;
    using Infragistics.Win.UltraWinToolbars;

    /// <summary>
    /// This form lists the security groups and lets the user open or create them.
    /// </summary>
    public class SecurityGroupsForm : System.Windows.Forms.Form
    {
        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGrid1;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SecurityGroupsForm_UltraToolbarsDockArea_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SecurityGroupsForm_UltraToolbarsDockArea_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SecurityGroupsForm_UltraToolbarsDockArea_Bottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SecurityGroupsForm_UltraToolbarsDockArea_Top;
        private System.Windows.Forms.HelpProvider helpProvider1;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Holds the grid element found under the pointer at the last mouse press.
        /// </summary>
        private Infragistics.Win.UIElement mousedOverElement;

        public SecurityGroupsForm()
        {
            InitializeComponent();
        }


        /// <summary>
        /// The toolbars manager is built with this.components as its container, so disposing
        /// components also disposes the manager.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if(disposing)
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The toolbar holds its own NewButton and RefreshButton instances, while the manager's
        /// Tools collection holds the shared definitions with captions and images. The string keys
        /// link the two and are also the values ToolClick switches on. The Fill-docked grid is
        /// added first, so the dock areas added after it take their edges and the grid fills the
        /// space that is left.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("MainToolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolNew1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolRefresh1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("RefreshButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolRefresh2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("RefreshButton");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolNew2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NewButton");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            this.ultraGrid1 = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.ultraToolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._SecurityGroupsForm_UltraToolbarsDockArea_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SecurityGroupsForm_UltraToolbarsDockArea_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SecurityGroupsForm_UltraToolbarsDockArea_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SecurityGroupsForm_UltraToolbarsDockArea_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraGrid1
            // 
            this.ultraGrid1.Cursor = System.Windows.Forms.Cursors.Hand;
            this.ultraGrid1.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            this.ultraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraGrid1.Location = new System.Drawing.Point(0, 26);
            this.ultraGrid1.Name = "ultraGrid1";
            this.ultraGrid1.Size = new System.Drawing.Size(536, 499);
            this.ultraGrid1.TabIndex = 1;
            this.ultraGrid1.Text = "ultraGrid1";
            this.ultraGrid1.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.ultraGrid1_ClickCellButton);
            this.ultraGrid1.KeyUp += new System.Windows.Forms.KeyEventHandler(this.ultraGrid1_KeyUp);
            this.ultraGrid1.MouseDown += new System.Windows.Forms.MouseEventHandler(this.ultraGrid1_MouseDown);
            // 
            // ultraToolbarsManager
            // 
            this.ultraToolbarsManager.DesignerFlags = 1;
            this.ultraToolbarsManager.DockWithinContainer = this;
            this.ultraToolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.ultraToolbarsManager.MdiMergeable = false;
            this.ultraToolbarsManager.ShowFullMenusDelay = 500;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonToolNew1,
            buttonToolRefresh1});
            ultraToolbar1.Text = "MainToolbar";
            this.ultraToolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            this.ultraToolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.ultraToolbarsManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.ultraToolbarsManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            appearance1.Image = global::GarroNex.Properties.Resources.Refresh32;
            buttonToolRefresh2.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
            appearance2.Image = global::GarroNex.Properties.Resources.Refresh16;
            buttonToolRefresh2.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
            buttonToolRefresh2.SharedPropsInternal.Caption = "RefreshButton";
            buttonToolRefresh2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            appearance7.Image = global::GarroNex.Properties.Resources.New32;
            buttonToolNew2.SharedPropsInternal.AppearancesLarge.Appearance = appearance7;
            appearance8.Image = global::GarroNex.Properties.Resources.New16;
            buttonToolNew2.SharedPropsInternal.AppearancesSmall.Appearance = appearance8;
            buttonToolNew2.SharedPropsInternal.Caption = "NewButton";
            buttonToolNew2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            this.ultraToolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonToolRefresh2,
            buttonToolNew2});
            this.ultraToolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager_ToolClick);
            // 
            // _SecurityGroupsForm_UltraToolbarsDockArea_Left
            // 
            this._SecurityGroupsForm_UltraToolbarsDockArea_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SecurityGroupsForm_UltraToolbarsDockArea_Left.BackColor = System.Drawing.SystemColors.Control;
            this._SecurityGroupsForm_UltraToolbarsDockArea_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._SecurityGroupsForm_UltraToolbarsDockArea_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SecurityGroupsForm_UltraToolbarsDockArea_Left.Location = new System.Drawing.Point(0, 26);
            this._SecurityGroupsForm_UltraToolbarsDockArea_Left.Name = "_SecurityGroupsForm_UltraToolbarsDockArea_Left";
            this._SecurityGroupsForm_UltraToolbarsDockArea_Left.Size = new System.Drawing.Size(0, 499);
            this._SecurityGroupsForm_UltraToolbarsDockArea_Left.ToolbarsManager = this.ultraToolbarsManager;
            // 
            // _SecurityGroupsForm_UltraToolbarsDockArea_Right
            // 
            this._SecurityGroupsForm_UltraToolbarsDockArea_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SecurityGroupsForm_UltraToolbarsDockArea_Right.BackColor = System.Drawing.SystemColors.Control;
            this._SecurityGroupsForm_UltraToolbarsDockArea_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._SecurityGroupsForm_UltraToolbarsDockArea_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SecurityGroupsForm_UltraToolbarsDockArea_Right.Location = new System.Drawing.Point(536, 26);
            this._SecurityGroupsForm_UltraToolbarsDockArea_Right.Name = "_SecurityGroupsForm_UltraToolbarsDockArea_Right";
            this._SecurityGroupsForm_UltraToolbarsDockArea_Right.Size = new System.Drawing.Size(0, 499);
            this._SecurityGroupsForm_UltraToolbarsDockArea_Right.ToolbarsManager = this.ultraToolbarsManager;
            // 
            // _SecurityGroupsForm_UltraToolbarsDockArea_Bottom
            // 
            this._SecurityGroupsForm_UltraToolbarsDockArea_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SecurityGroupsForm_UltraToolbarsDockArea_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._SecurityGroupsForm_UltraToolbarsDockArea_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._SecurityGroupsForm_UltraToolbarsDockArea_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SecurityGroupsForm_UltraToolbarsDockArea_Bottom.Location = new System.Drawing.Point(0, 525);
            this._SecurityGroupsForm_UltraToolbarsDockArea_Bottom.Name = "_SecurityGroupsForm_UltraToolbarsDockArea_Bottom";
            this._SecurityGroupsForm_UltraToolbarsDockArea_Bottom.Size = new System.Drawing.Size(536, 0);
            this._SecurityGroupsForm_UltraToolbarsDockArea_Bottom.ToolbarsManager = this.ultraToolbarsManager;
            // 
            // _SecurityGroupsForm_UltraToolbarsDockArea_Top
            // 
            this._SecurityGroupsForm_UltraToolbarsDockArea_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SecurityGroupsForm_UltraToolbarsDockArea_Top.BackColor = System.Drawing.SystemColors.Control;
            this._SecurityGroupsForm_UltraToolbarsDockArea_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._SecurityGroupsForm_UltraToolbarsDockArea_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SecurityGroupsForm_UltraToolbarsDockArea_Top.Location = new System.Drawing.Point(0, 0);
            this._SecurityGroupsForm_UltraToolbarsDockArea_Top.Name = "_SecurityGroupsForm_UltraToolbarsDockArea_Top";
            this._SecurityGroupsForm_UltraToolbarsDockArea_Top.Size = new System.Drawing.Size(536, 26);
            this._SecurityGroupsForm_UltraToolbarsDockArea_Top.ToolbarsManager = this.ultraToolbarsManager;
            // 
            // SecurityGroupsForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(536, 525);
            this.ControlBox = false;
            this.Controls.Add(this.ultraGrid1);
            this.Controls.Add(this._SecurityGroupsForm_UltraToolbarsDockArea_Left);
            this.Controls.Add(this._SecurityGroupsForm_UltraToolbarsDockArea_Right);
            this.Controls.Add(this._SecurityGroupsForm_UltraToolbarsDockArea_Bottom);
            this.Controls.Add(this._SecurityGroupsForm_UltraToolbarsDockArea_Top);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.helpProvider1.SetHelpKeyword(this, "");
            this.helpProvider1.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.Name = "SecurityGroupsForm";
            this.helpProvider1.SetShowHelp(this, true);
            this.Text = "SecurityGroupsForm";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.SecurityGroupsForm_Closing);
            this.Load += new System.EventHandler(this.SecurityGroupsForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager)).EndInit();
            this.ResumeLayout(false);

        }

        private void SecurityGroupsForm_Load(object sender, System.EventArgs e)
        {
            this.helpProvider1.HelpNamespace = Util.BaseHelpUrl + "contents.htm";
            // Loaded and saved under the same key as in SecurityGroupsForm_Closing, so the two
            // must match.
            Util.LoadFormCustomization("SecurityGroupsForm", this, this.ultraToolbarsManager, true);

            // The New button is shown only when the SecurityGroup right is greater than 2.
            this.ultraToolbarsManager.Tools["NewButton"].SharedProps.Visible = AyaBizUtils.Right("Object.SecurityGroup") > 2;
            // An empty list is bound first so that band 0 and its columns exist before
            // localization and before RefreshData reads that band for the sort and filter
            // settings.
            this.ultraGrid1.DataSource = GARRATO.GarroNex.BLL.SecurityGroupList.GetEmptyList();
            // Sorting is by one column at a time, and filter rows are turned off.
            this.ultraGrid1.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            this.ultraGrid1.DisplayLayout.CaptionAppearance.TextHAlign = Infragistics.Win.HAlign.Left;
            Util.Localize(this);
            RefreshData(false);

            // This runs after data is bound and needs a column keyed "LT_O_SecurityGroup". The cell
            // button raises ClickCellButton.
            this.ultraGrid1.DisplayLayout.Bands[0].Columns["LT_O_SecurityGroup"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;
            foreach (Infragistics.Win.UltraWinGrid.UltraGridColumn col in this.ultraGrid1.DisplayLayout.Bands[0].Columns)
            {
                // With ActivateOnly, cells can take focus for keyboard opening but cannot be
                // edited in place.
                col.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            }
            // Styling is applied last, after the column styles and activation above are set.
            Util.GridStyler(this.ultraGrid1);
        }

        private void SecurityGroupsForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            Util.SaveFormCustomization("SecurityGroupsForm", this, this.ultraToolbarsManager, true);
        }

        /// <summary>
        /// Every call in this form passes false for doFilter.
        /// </summary>
        private void RefreshData(bool doFilter)
        {
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            bool iAmIstrue = false;
            // The ref flag is set while the sort and filter XML is built, and is then passed to
            // SetGridFilteredStyle.
            ultraGrid1.DataSource = SecurityGroupList.GetList(Util.GetGridSortAndFilterXML(ultraGrid1.DisplayLayout.Bands[0], doFilter, ref iAmIstrue));

            // The caption counts filtered-in rows, for example "Security Groups - 5 items".
            this.ultraGrid1.Text = Util._ControlText.GetLocalizedText("Security Groups") + " - " + this.ultraGrid1.Rows.FilteredInRowCount.ToString() + " items";

            Util.SetGridFilteredStyle(ultraGrid1, iAmIstrue);
            // Closes the BeginUpdate that callers issue before calling RefreshData, so the grid
            // repaints once after the new list is bound.
            ultraGrid1.EndUpdate();
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
        }

        private void ultraGrid1_MouseDown(object sender, MouseEventArgs e)
        {
            // Stores the grid element under the pointer on every button press, not only on
            // right-clicks.
            mousedOverElement = ultraGrid1.DisplayLayout.UIElement.ElementFromPoint(new Point(e.X, e.Y));
            if (e.Button == MouseButtons.Right)
            {
                // A null result means the click was not on a name-value button, so no menu is
                // shown.
                GARRATO.GarroNex.BLL.GridNameValueCellItem item = Util.NameValueButtonRightClicked(ultraGrid1, e);
                if (item != null)
                {
                    Util.DisplayObjectContextMenu(item.RootObjectType, item.Value, this);
                }
            }
        }




        /// <summary>
        /// The cell value is cast straight to GridNameValueCellItem. The row index is passed so
        /// that EditRecord can reselect the same position after a reload.
        /// </summary>
        private void ultraGrid1_ClickCellButton(object sender, CellEventArgs e)
        {
            this.EditRecord((GARRATO.GarroNex.BLL.GridNameValueCellItem) e.Cell.Value, e.Cell.Row.Index);
        }

        private void ultraGrid1_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // The check compares the full type name as a string, so only that exact type matches
            // and a derived type would not.
            if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.Space)
            {
                UltraGridCell cell = this.ultraGrid1.ActiveCell;
                // Only cells holding a name-value item open an editor. Handled keeps the key from
                // being processed further.
                if (cell != null && cell.Value.GetType().ToString() == "GARRATO.GarroNex.BLL.GridNameValueCellItem")
                {
                    e.Handled = true;
                    this.EditRecord((GARRATO.GarroNex.BLL.GridNameValueCellItem)cell.Value, cell.Row.Index);
                }
            }
        }

        /// <summary>
        /// Shared by the button-click path and the keyboard path. The index is a position in the
        /// grid, not an identifier, so after a reload it selects whatever row now sits at that
        /// position.
        /// </summary>
        private void EditRecord(GARRATO.GarroNex.BLL.GridNameValueCellItem item, int index)
        {
            // An empty Guid means there is no record to open.
            if (item == null || item.Value == Guid.Empty) return;
            // Util.EditRecord picks the editor from RootObjectType and opens the record by its
            // Guid. It returns whether the record changed.
            bool result = Util.EditRecord(item.RootObjectType, item.Value);
            // The list is reloaded only when the editor reports a change.
            if (result)
            {
                // Pairs with the EndUpdate at the end of RefreshData.
                this.ultraGrid1.BeginUpdate();
                RefreshData(false);
                // After a refresh the list may be shorter. If row 4 was edited and only 4 rows
                // remain, no row is reselected.
                if (index < this.ultraGrid1.Rows.Count)
                {
                    this.ultraGrid1.ActiveRow = this.ultraGrid1.Rows[index];
                }
            }
        }

        /// <summary>
        /// Gives callers outside the form the toolbars manager itself, not a copy.
        /// </summary>
        public Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ToolBar
        {
            // The toolbar is localized on every read, so callers always get translated captions.
            get { Util.Localize(ultraToolbarsManager);  return this.ultraToolbarsManager; }
        }

        /// <summary>
        /// The keys here must match the tool keys created in InitializeComponent. Any other key
        /// does nothing.
        /// </summary>
        private void ultraToolbarsManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                case "NewButton":
                    SecurityGroupInfoForm iform = new SecurityGroupInfoForm();
                    // The dialog edits a fresh item from SecurityGroup.NewItem instead of a row
                    // taken from the grid.
                    iform.SecurityGroupToEdit = GARRATO.GarroNex.BLL.SecurityGroup.NewItem();
                    // The form is hidden before ShowDialog so that it appears only as a modal
                    // dialog.
                    iform.Visible = false;
                    System.Windows.Forms.DialogResult result = iform.ShowDialog();
                    break;
                case "RefreshButton":
                    // Suspends painting; RefreshData ends the update after the reload.
                    this.ultraGrid1.BeginUpdate();
                    RefreshData(false);
                    break;
            }
        }


    }
}
