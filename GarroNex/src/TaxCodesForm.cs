/*
 * Shows the tax codes in an editable grid bound to a TaxCodes collection that is loaded when the
 * form loads and saved only when it closes, so edits and deletes stay in memory until then. Saved
 * rows are locked except for two columns, and new rows are entered through a fixed add row at the
 * top. On load the form restores the grid layout and toolbar customization, preselects the row set
 * through SelectedRecordID, and shows or hides the Reports menu by the user's report right.
 * Deletes that include a global default tax code are refused. SelectedRecordID must be set before
 * the form loads, and ChangesMade is only meaningful after the form has closed.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using log4net;
using CSLA;
using Infragistics.Win.UltraWinGrid;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.Printing;

namespace GarroNex
{
    public class TaxCodesForm : Form
    {
        #region 构造函数

        /// <summary>
        /// 构造函数
        /// </summary>
        public TaxCodesForm()
        {
            InitializeComponent();
        }

        #endregion

        #region 变量
        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGrid1;
        private System.Windows.Forms.ErrorProvider ep;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Bottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
        private System.Windows.Forms.HelpProvider helpProvider1;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Loaded and bound in the load handler, then saved in the closing handler; it is null
        /// until the form has loaded.
        /// </summary>
        private TaxCodes TaxCodesVariable;
        /// <summary>
        /// Set to true only when closing actually saves the collection; ChangesMade exposes it.
        /// </summary>
        private bool AddedChanges;
        /// <summary>
        /// Guid.Empty means there is no row to preselect on load.
        /// </summary>
        private System.Guid DefaultSelectedRecID = System.Guid.Empty;
        /// <summary>
        /// A single tooltip shared by every broken-rule hover message, so hovering never creates a
        /// new one.
        /// </summary>
        private ToolTip tooltipError = new ToolTip();
        #endregion

        #region 释放空间


        /// <summary>
        /// 释放空间
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion

        #region 初始化
        /// <summary>
        /// The toolbar and the manager's tool collection each get a tool with the key
        /// BANK_BUTTON_Reports. The toolbar's copy takes its caption, print images and
        /// ReportListTool child from the manager's copy through that shared key.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("MainMenuToolbar");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("BANK_BUTTON_Reports");
            Infragistics.Win.UltraWinToolbars.ListTool listTool1 = new Infragistics.Win.UltraWinToolbars.ListTool("ReportListTool");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("BANK_BUTTON_Reports");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool listTool2 = new Infragistics.Win.UltraWinToolbars.ListTool("ReportListTool");
            this.ultraGrid1 = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.ep = new System.Windows.Forms.ErrorProvider(this.components);
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._UltraToolbarsDockArea_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._UltraToolbarsDockArea_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._UltraToolbarsDockArea_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._UltraToolbarsDockArea_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ep)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraGrid1
            // 
            this.ultraGrid1.Cursor = System.Windows.Forms.Cursors.Hand;
            this.ultraGrid1.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this.ultraGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraGrid1.Location = new System.Drawing.Point(0, 23);
            this.ultraGrid1.Name = "ultraGrid1";
            this.ultraGrid1.Size = new System.Drawing.Size(520, 342);
            this.ultraGrid1.TabIndex = 0;
            this.ultraGrid1.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.FormUtil_InitializeRow);
            this.ultraGrid1.BeforeRowsDeleted += new Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventHandler(this.TaxCodesBeforeRowsDeleted);
            this.ultraGrid1.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.ultraGrid1_MouseEnterElement);
            // 
            // ep
            // 
            this.ep.ContainerControl = this;
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.ultraToolbarsManager1.ShowFullMenusDelay = 500;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool1});
            ultraToolbar1.Text = "MainMenuToolbar";
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            this.ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.ultraToolbarsManager1.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.ultraToolbarsManager1.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            listTool1.DisplayCheckmark = false;
            appearance1.Image = global::GarroNex.Properties.Resources.Print32;
            popupMenuTool2.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
            appearance2.Image = global::GarroNex.Properties.Resources.Print16;
            popupMenuTool2.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
            popupMenuTool2.SharedPropsInternal.Caption = "BANK_BUTTON_Reports";
            popupMenuTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            listTool2});
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            listTool1,
            popupMenuTool2});
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager1_ToolClick);
            // 
            // _UltraToolbarsDockArea_Left
            // 
            this._UltraToolbarsDockArea_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._UltraToolbarsDockArea_Left.BackColor = System.Drawing.SystemColors.Control;
            this._UltraToolbarsDockArea_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._UltraToolbarsDockArea_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._UltraToolbarsDockArea_Left.Location = new System.Drawing.Point(0, 23);
            this._UltraToolbarsDockArea_Left.Name = "_UltraToolbarsDockArea_Left";
            this._UltraToolbarsDockArea_Left.Size = new System.Drawing.Size(0, 342);
            this._UltraToolbarsDockArea_Left.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _UltraToolbarsDockArea_Right
            // 
            this._UltraToolbarsDockArea_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._UltraToolbarsDockArea_Right.BackColor = System.Drawing.SystemColors.Control;
            this._UltraToolbarsDockArea_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._UltraToolbarsDockArea_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._UltraToolbarsDockArea_Right.Location = new System.Drawing.Point(520, 23);
            this._UltraToolbarsDockArea_Right.Name = "_UltraToolbarsDockArea_Right";
            this._UltraToolbarsDockArea_Right.Size = new System.Drawing.Size(0, 342);
            this._UltraToolbarsDockArea_Right.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _UltraToolbarsDockArea_Top
            // 
            this._UltraToolbarsDockArea_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._UltraToolbarsDockArea_Top.BackColor = System.Drawing.SystemColors.Control;
            this._UltraToolbarsDockArea_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._UltraToolbarsDockArea_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._UltraToolbarsDockArea_Top.Location = new System.Drawing.Point(0, 0);
            this._UltraToolbarsDockArea_Top.Name = "_UltraToolbarsDockArea_Top";
            this._UltraToolbarsDockArea_Top.Size = new System.Drawing.Size(520, 23);
            this._UltraToolbarsDockArea_Top.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _UltraToolbarsDockArea_Bottom
            // 
            this._UltraToolbarsDockArea_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._UltraToolbarsDockArea_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._UltraToolbarsDockArea_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._UltraToolbarsDockArea_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._UltraToolbarsDockArea_Bottom.Location = new System.Drawing.Point(0, 365);
            this._UltraToolbarsDockArea_Bottom.Name = "_UltraToolbarsDockArea_Bottom";
            this._UltraToolbarsDockArea_Bottom.Size = new System.Drawing.Size(520, 0);
            this._UltraToolbarsDockArea_Bottom.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // TaxCodesForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(520, 365);
            this.Controls.Add(this.ultraGrid1);
            this.Controls.Add(this._UltraToolbarsDockArea_Left);
            this.Controls.Add(this._UltraToolbarsDockArea_Right);
            this.Controls.Add(this._UltraToolbarsDockArea_Bottom);
            this.Controls.Add(this._UltraToolbarsDockArea_Top);
            this.helpProvider1.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.Name = "TaxCodesForm";
            this.helpProvider1.SetShowHelp(this, true);
            this.ShowInTaskbar = false;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.TaxCodesForm_Closing);
            this.Load += new System.EventHandler(this.TaxCodesForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ep)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        #region 表单事件
        /// <summary>
        /// Data is bound before the grid is localized and locked, because the grid's columns exist
        /// only after binding. Preselection runs after the saved layout has been applied.
        /// </summary>
        private void TaxCodesForm_Load(object sender, System.EventArgs e)
        {
            #region 加载

            this.helpProvider1.HelpNamespace = Util.BaseHelpUrl + "IxnoViaGarroNex_UsersGuideTheTaskBar_mnuO1SeT.htm";
            this.Icon = global::GarroNex.Properties.Resources.TaxCodes16icon;
            this.ultraGrid1.Text = "";
            this.Text = Util._ControlText.GetLocalizedText("Tax code maintenance");
            TaxCodesVariable = TaxCodes.GetItems();
            this.ultraGrid1.DataSource = TaxCodesVariable;

            LocalizeAndPreventUserEditOfGrid();
            Util.LoadFormCustomization("MainMenuToolbar", this, ultraToolbarsManager1, false);

            // Every row is scanned, and a row is selected when its ID cell holds the same Guid. If
            // no row matches, nothing is selected; the ID column check skips the scan when the
            // layout has no such column.
            if (DefaultSelectedRecID != Guid.Empty)
            {
                if (this.ultraGrid1.DisplayLayout.Bands[0].Columns.Exists("ID"))
                {
                    foreach (UltraGridRow r in this.ultraGrid1.Rows)
                    {
                        if ((Guid)r.Cells["ID"].Value == DefaultSelectedRecID)
                        {
                            r.Selected = true;
                        }
                    }
                }
            }

            // Reports are offered only at a report right of 2 or more; below that the
            // Reports menu is hidden and its list is never filled.
            if (AyaBizUtils.Right("Object.Report") < 2)
            {
                this.ultraToolbarsManager1.Tools["BANK_BUTTON_Reports"].SharedProps.Visible = false;
            }
            else
            {
                this.ultraToolbarsManager1.Tools["BANK_BUTTON_Reports"].SharedProps.Visible = true;
                Util.ReportFillList(this.ultraToolbarsManager1.Tools ["ReportListTool"], TaxCodes.ReportKey, "");
            }

            #endregion
        }
        private void TaxCodesForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            #region 关闭

            //make sure to fire last event of ultragrid when closing 
            this.ultraGrid1.UpdateData();

            // There are three cases. If the collection is savable, it is saved and flagged. If it
            // is dirty but not savable, for example because rules are broken, the user is asked
            // whether to close anyway. If it is unchanged, nothing is saved.
            if (this.TaxCodesVariable.IsSavable)
            {
                AddedChanges = true;
                this.TaxCodesVariable.Save();
            }
            else if (this.TaxCodesVariable.IsDirty)
            {
                // Any answer other than Yes keeps the form open and skips the layout save below.
                // Yes closes the form and drops the unsaved edits.
                if (Util.PromptForBrokenRulesCancelSave() != DialogResult.Yes)
                {
                    e.Cancel = true;
                    return;
                }
            }
            // Layout and toolbar state are written only when the close goes ahead.
            Util.SaveGridLayout("MainMenuToolbar", "", "",ultraGrid1);
            Util.SaveFormCustomization("MainMenuToolbar", this,ultraToolbarsManager1, false);

            #endregion
        }
        #endregion

        #region Grid表格
        private void LocalizeAndPreventUserEditOfGrid()
        {
            #region 表格
            this.ultraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            // New rows are typed into the fixed top row. They stay fully editable, because
            // FormUtil_InitializeRow locks only rows that are not new.
            this.ultraGrid1.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;

            //localize anything that needs localizing in the grid on screen
            Util.GridPreLocalize("TaxCodesDecimalPlaces", ultraGrid1.DisplayLayout.Bands[0]);

            //hide any internal columns that aren't wanted on screen
            Util.GridHideEditableBizObjectInternalFields(this.ultraGrid1);

            //grid layout for column positions etc in previously saved customization state
            Util.FetchGridLayout("MainMenuToolbar", "", this.ultraGrid1);

            //localize grid caption and column headings
            Util.LocalizeGrid(this.ultraGrid1);
            #endregion
        }
        #endregion

        #region 公共函数
        /// <summary>
        /// 获取是否已经修改和改变
        /// </summary>
        public bool ChangesMade
        {
            // True only after a close that saved, so a caller reads it once the form has closed.
            get { return AddedChanges; }
        }
        public object SelectedRecordID
        {
            get { return DefaultSelectedRecID; }
            set {
                // A null value leaves the earlier choice in place. A non-null value must be a
                // boxed Guid, or the cast throws InvalidCastException.
                if (value != null)
                   DefaultSelectedRecID = (Guid) value; 
                }
        }
        #endregion

        #region 错误提示
        /// <summary>
        /// Runs for each row as the grid builds it. In a row already saved, every cell except ID
        /// and ReadOnlyComment becomes NoEdit, so existing codes can only be deleted or annotated.
        /// Broken-rule icons are then drawn for every row, new or saved.
        /// </summary>
        private void FormUtil_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            //If not a new record, set the cells to "NoEdit" activation
            if (!((BusinessBase)e.Row.ListObject).IsNew)
            {
                foreach (UltraGridCell c in e.Row.Cells)
                {
                    if (c.Column.Key != "ID")
                    {
                        if (c.Column.Key != "ReadOnlyComment")
                            c.Activation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
                    }
                }
            }
            Util.GridShowBrokenRulesErrorIcons(e);
        }
        /// <summary>
        /// 鼠标进入活动中
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ultraGrid1_MouseEnterElement(object sender, Infragistics.Win.UIElementEventArgs e)
        {
            // Shows the broken-rule message of the element under the mouse in the shared tooltip.
            Util.GridShowBrokenRulesToolTip(e, this.tooltipError);
        }

        private void ultraToolbarsManager1_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                case "ReportListTool":
                    {
                        // The chosen report is run against the grid's current data source. The
                        // list is then refilled so that it matches the reports available after the
                        // run.
                        bool bDataChanged = Util.ReportHandleToolClick(e.Tool, TaxCodes.ReportKey, this.ultraGrid1.DataSource);
                        Util.ReportFillList(this.ultraToolbarsManager1.Tools["ReportListTool"], TaxCodes.ReportKey, "");
                        break;
                    }
            }
        }
        #endregion

        #region 删除事件处理
        /// <summary>
        /// 如果试图删除我们禁止的税号，则阻止
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void TaxCodesBeforeRowsDeleted(object sender, Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs e)
        {
            // Every row in the delete batch is checked. The row's ID must hold a Guid, and that
            // Guid is looked up against the global default tax codes; a batch holding a default
            // code is refused outright, with an error prompt.
            bool isDefault = false;
            // The loop does not stop at the first match, and one default code anywhere in the
            // batch is enough to cancel the whole delete.
            foreach (Infragistics.Win.UltraWinGrid.UltraGridRow r in e.Rows)
                if (AyaBizUtils.GlobalSettings.TaxCodeIsADefault((Guid)r.Cells["ID"].Value)) isDefault = true;
            if (isDefault)
            {
                // The grid keeps every selected row when the delete is cancelled here.
                Util.PromptWithIconOKOnlyFromLocaleKey("TaxCodeIsADefaultNoDelete", MessageBoxIcon.Error);
                e.Cancel = true;
            }
            else
            {
                // A row that already exists is removed from the grid here and held by the collection
                // as deleted, so it is removed from the database by the save on close. A new, unsaved
                // row falls through and is removed at once.
                if (!((BusinessBase)e.Rows[0].ListObject).IsNew)
                {
                    e.Cancel = false; //the grid removes it from the collection, which marks it deleted
                    //so that saving changes on close deletes it.
                    //(The delete is committed when the user closes the window)
                    MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("RecordIsBeingMarkedForDeletion"), Util._ControlText.GetLocalizedText("BANK")), "", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }
        #endregion
    }
}
