/*
 * Edits one task group (its name, note, active flag and the tasks assigned to it) in a form with
 * two grids side by side. The left grid is fed from a one-table DataSet filled with every entry of
 * TaskPickList, and the right grid is bound to the group's Tasks collection. Arrow buttons in the
 * left grid add one task, the arrow column's header adds all missing ones, and a delete button in
 * the right grid removes a task. Toolbar clicks go through OnToolClick into SaveChanges, which
 * saves, deletes, closes or starts a new record depending on the RecordActionType passed.
 * _TaskGroup must be assigned through TaskGroupToEdit before the form loads, because Load and
 * every later handler use it. While the form is open, an Application.Idle handler keeps the Save
 * button and the title in step with the object.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using CSLA;
namespace GarroNex
{
	/// <summary>
	/// 
	/// </summary>
	public class TaskGroupsForm : System.Windows.Forms.Form
	{
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager utmMain;
		private System.Windows.Forms.Panel pnlContainer;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Left;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Right;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Top;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Bottom;
    private Infragistics.Win.UltraWinEditors.UltraTextEditor EditTextBoxName;
    private Infragistics.Win.UltraWinEditors.UltraTextEditor EditTextBoxNote;
    private Infragistics.Win.Misc.UltraLabel UltraLabel4;
    private Infragistics.Win.Misc.UltraLabel UltraLabel5;
    private Infragistics.Win.UltraWinEditors.UltraCheckEditor EditCheckBoxActive;
		private System.Windows.Forms.ErrorProvider EditErrorProvider;
		private System.Windows.Forms.Panel _Panel_GridAndLabel;
    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.Panel _Panel_AvailableGridAndLabel;
    private Infragistics.Win.UltraWinGrid.UltraGrid AvailableGrid;
    private Infragistics.Win.UltraWinEditors.UltraPictureBox UltraPictureBox1;
    private UltraGrid AssignedGrid;
    /// <summary>
    /// Placed at a negative X, so it sits outside the visible area of the form; it exists only to
    /// carry a binding made in SetupBindings.
    /// </summary>
    private CheckBox checkActiveAssigned;
    /// <summary>
    /// Backs AvailableGrid and holds one table of string, Guid and bool columns. It is created in
    /// Load and must exist before LoadAvailableTasksDataTableGridData runs.
    /// </summary>
    private DataSet ds;
    private bool _ApplyFormCustomization = false;
		/// <summary>
		/// Set to true by SaveChanges just before it calls Close, so the Closing handler skips its
		/// prompt-to-save step.
		/// </summary>
		private bool _Closing = false;
    /// <summary>
    /// The business object being edited. Save in SaveOnly replaces it with the returned instance,
    /// so the bindings are redone each time it changes.
    /// </summary>
    private TaskGroup _TaskGroup;
    /// <summary>
    /// Set after any successful save or delete and read by callers through ChangesMade.
    /// </summary>
    private bool _FormChangesMade = false;
    /// <summary>
    /// Set only by the delete path in SaveChanges.
    /// </summary>
    private bool _SelectedItemDeleted = false;
    /// <summary>
    /// Built on the first tool click and static, so every instance of the form shares it. It maps
    /// toolbar keys to the case numbers of the switch in OnToolClick.
    /// </summary>
    private static Dictionary<string, int> keyActionMapping;

		/// <summary>
		/// 
		/// </summary>
		public TaskGroupsForm()
		{
			// Only creates the controls and wires their events; all data setup waits for Load.
			InitializeComponent();

		}
		/// <summary>
		/// 
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose( bool disposing )
		{
			// components owns utmMain and EditErrorProvider, which were created with it as their
			// container.
			if (disposing && components != null)
				components.Dispose();

			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// 
		/// </summary>
		private void InitializeComponent()
		{
      this.components = new System.ComponentModel.Container();
      Infragistics.Win.UltraWinToolbars.UltraToolbar utbMain = new Infragistics.Win.UltraWinToolbars.UltraToolbar("utbMain");
      Infragistics.Win.UltraWinToolbars.ComboBoxTool T_SetCurrentItem = new Infragistics.Win.UltraWinToolbars.ComboBoxTool(global::A.W.A(137222));
      Infragistics.Win.UltraWinToolbars.ButtonTool T_SaveExit = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(4730));
      Infragistics.Win.UltraWinToolbars.ButtonTool T_History = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1468));
      Infragistics.Win.UltraWinToolbars.ButtonTool T_SaveNew = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(4969));
      Infragistics.Win.UltraWinToolbars.ButtonTool T_Save = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(5012));
      Infragistics.Win.UltraWinToolbars.ButtonTool T_TaskPickList = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(137269));
      Infragistics.Win.UltraWinToolbars.ButtonTool T_Delete = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(5049));
      Infragistics.Win.UltraWinToolbars.ButtonTool T_Exit = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(5090));
      Infragistics.Win.UltraWinToolbars.ButtonTool ButtonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(4730));
      Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool ButtonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1468));
      Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool ButtonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(5012));
      Infragistics.Win.UltraWinToolbars.ButtonTool ButtonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(4969));
      Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool ButtonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(5090));
      Infragistics.Win.UltraWinToolbars.ButtonTool ButtonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(5049));
      Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool ButtonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(137269));
      Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ComboBoxTool ComboBoxTool1 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool(global::A.W.A(137222));
      Infragistics.Win.ValueList ValueList1 = new Infragistics.Win.ValueList(0);
      this.checkActiveAssigned = new System.Windows.Forms.CheckBox();
      this.utmMain = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
      this.pnlContainer = new System.Windows.Forms.Panel();
      this._Panel_GridAndLabel = new System.Windows.Forms.Panel();
      this.AssignedGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
      this.UltraLabel5 = new Infragistics.Win.Misc.UltraLabel();
      this.EditTextBoxNote = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
      this.EditCheckBoxActive = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.EditTextBoxName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
      this.UltraLabel4 = new Infragistics.Win.Misc.UltraLabel();
      this._Panel_AvailableGridAndLabel = new System.Windows.Forms.Panel();
      this.AvailableGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
      this.UltraPictureBox1 = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
      this._UltraToolbarsDockArea_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
      this._UltraToolbarsDockArea_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
      this._UltraToolbarsDockArea_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
      this._UltraToolbarsDockArea_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
      this.EditErrorProvider = new System.Windows.Forms.ErrorProvider(this.components);
      ((System.ComponentModel.ISupportInitialize)(this.utmMain)).BeginInit();
      this.pnlContainer.SuspendLayout();
      this._Panel_GridAndLabel.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.AssignedGrid)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.EditTextBoxNote)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.EditCheckBoxActive)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.EditTextBoxName)).BeginInit();
      this._Panel_AvailableGridAndLabel.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.AvailableGrid)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.EditErrorProvider)).BeginInit();
      this.SuspendLayout();
      // 
      // checkActiveAssigned
      // 
      this.checkActiveAssigned.Location = new System.Drawing.Point(-280, 24);
      this.checkActiveAssigned.Name = "checkActiveAssigned";
      this.checkActiveAssigned.Size = new System.Drawing.Size(146, 24);
      this.checkActiveAssigned.TabIndex = 5;
      // 
      // utmMain
      // 
      this.utmMain.DesignerFlags = 1;
      this.utmMain.DockWithinContainer = this;
      this.utmMain.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
      this.utmMain.ShowFullMenusDelay = 500;
      utbMain.DockedColumn = 0;
      utbMain.DockedRow = 0;
      utbMain.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            T_SetCurrentItem,
            T_SaveExit,
            T_History,
            T_SaveNew,
            T_Save,
            T_TaskPickList,
            T_Delete,
            T_Exit});
      utbMain.Text = "utbMain";
      this.utmMain.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            utbMain});
      this.utmMain.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
      this.utmMain.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
      this.utmMain.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
      ButtonTool1.SharedPropsInternal.AccessibleDescription = global::A.W.A(7513);
      appearance1.Image = global::A.B.SaveExit32;
      ButtonTool1.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
      appearance2.Image = global::A.B.SaveExit16;
      ButtonTool1.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
      ButtonTool1.SharedPropsInternal.Caption = global::A.W.A(4730);
      appearance18.Image = global::A.B.RecordHistory32;
      ButtonTool2.SharedPropsInternal.AppearancesLarge.Appearance = appearance18;
      appearance20.Image = global::A.B.RecordHistory16;
      ButtonTool2.SharedPropsInternal.AppearancesSmall.Appearance = appearance20;
      ButtonTool2.SharedPropsInternal.Caption = global::A.W.A(1468);
      ButtonTool3.SharedPropsInternal.Caption = global::A.W.A(5012);
      ButtonTool3.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
      appearance3.Image = global::A.B.SaveNew32;
      ButtonTool4.SharedPropsInternal.AppearancesLarge.Appearance = appearance3;
      appearance4.Image = global::A.B.SaveNew16;
      ButtonTool4.SharedPropsInternal.AppearancesSmall.Appearance = appearance4;
      ButtonTool4.SharedPropsInternal.Caption = global::A.W.A(4969);
      ButtonTool5.SharedPropsInternal.Caption = global::A.W.A(5090);
      ButtonTool5.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
      appearance21.Image = global::A.B.Delete32;
      ButtonTool6.SharedPropsInternal.AppearancesLarge.Appearance = appearance21;
      appearance22.Image = global::A.B.Delete16;
      ButtonTool6.SharedPropsInternal.AppearancesSmall.Appearance = appearance22;
      ButtonTool6.SharedPropsInternal.Caption = global::A.W.A(5049);
      appearance5.Image = global::A.B.Task32;
      ButtonTool7.SharedPropsInternal.AppearancesLarge.Appearance = appearance5;
      appearance6.Image = global::A.B.Task16;
      ButtonTool7.SharedPropsInternal.AppearancesSmall.Appearance = appearance6;
      ButtonTool7.SharedPropsInternal.Caption = global::A.W.A(137269);
      ComboBoxTool1.SharedPropsInternal.Caption = global::A.W.A(137222);
      ComboBoxTool1.ValueList = ValueList1;
      this.utmMain.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ButtonTool1,
            ButtonTool2,
            ButtonTool3,
            ButtonTool4,
            ButtonTool5,
            ButtonTool6,
            ButtonTool7,
            ComboBoxTool1});
      this.utmMain.UseLargeImagesOnToolbar = true;
      this.utmMain.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.OnToolClick);
      this.utmMain.ToolValueChanged += new Infragistics.Win.UltraWinToolbars.ToolEventHandler(this.utmMain_ToolValueChanged);
      // 
      // pnlContainer
      // 
      this.pnlContainer.Controls.Add(this._Panel_GridAndLabel);
      this.pnlContainer.Controls.Add(this._Panel_AvailableGridAndLabel);
      this.pnlContainer.Cursor = System.Windows.Forms.Cursors.Default;
      this.pnlContainer.Dock = System.Windows.Forms.DockStyle.Fill;
      this.pnlContainer.Location = new System.Drawing.Point(0, 43);
      this.pnlContainer.Name = "pnlContainer";
      this.pnlContainer.Size = new System.Drawing.Size(712, 572);
      this.pnlContainer.TabIndex = 0;
      // 
      // _Panel_GridAndLabel
      // 
      this._Panel_GridAndLabel.Controls.Add(this.AssignedGrid);
      this._Panel_GridAndLabel.Controls.Add(this.UltraLabel5);
      this._Panel_GridAndLabel.Controls.Add(this.EditTextBoxNote);
      this._Panel_GridAndLabel.Controls.Add(this.EditCheckBoxActive);
      this._Panel_GridAndLabel.Controls.Add(this.EditTextBoxName);
      this._Panel_GridAndLabel.Controls.Add(this.UltraLabel4);
      this._Panel_GridAndLabel.Dock = System.Windows.Forms.DockStyle.Fill;
      this._Panel_GridAndLabel.Location = new System.Drawing.Point(480, 0);
      this._Panel_GridAndLabel.Name = "_Panel_GridAndLabel";
      this._Panel_GridAndLabel.Size = new System.Drawing.Size(232, 572);
      this._Panel_GridAndLabel.TabIndex = 4;
      // 
      // AssignedGrid
      // 
      this.AssignedGrid.Cursor = System.Windows.Forms.Cursors.Default;
      this.AssignedGrid.Dock = System.Windows.Forms.DockStyle.Bottom;
      this.AssignedGrid.Location = new System.Drawing.Point(0, 184);
      this.AssignedGrid.Name = "AssignedGrid";
      this.AssignedGrid.Size = new System.Drawing.Size(232, 388);
      this.AssignedGrid.TabIndex = 0;
      this.AssignedGrid.Text = global::A.W.A(137269);
      this.AssignedGrid.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.AssignedGrid_InitializeRow);
      this.AssignedGrid.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.AssignedGrid_ClickCellButton);
      this.AssignedGrid.MouseDown += new System.Windows.Forms.MouseEventHandler(this.AssignedGrid_MouseDown);
      // 
      // UltraLabel5
      // 
      this.UltraLabel5.Location = new System.Drawing.Point(10, 111);
      this.UltraLabel5.Name = "UltraLabel5";
      this.UltraLabel5.Size = new System.Drawing.Size(268, 18);
      this.UltraLabel5.TabIndex = 128;
      this.UltraLabel5.Tag = "";
      this.UltraLabel5.Text = global::A.W.A(137394);
      // 
      // EditTextBoxNote
      // 
      this.EditTextBoxNote.AcceptsReturn = true;
      this.EditTextBoxNote.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.EditTextBoxNote.Location = new System.Drawing.Point(10, 129);
      this.EditTextBoxNote.Multiline = true;
      this.EditTextBoxNote.Name = "EditTextBoxNote";
      this.EditTextBoxNote.Size = new System.Drawing.Size(207, 46);
      this.EditTextBoxNote.TabIndex = 125;
      // 
      // EditCheckBoxActive
      // 
      this.EditCheckBoxActive.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.EditCheckBoxActive.Checked = true;
      this.EditCheckBoxActive.CheckState = System.Windows.Forms.CheckState.Checked;
      this.EditCheckBoxActive.Location = new System.Drawing.Point(10, 74);
      this.EditCheckBoxActive.Name = "EditCheckBoxActive";
      this.EditCheckBoxActive.Size = new System.Drawing.Size(111, 28);
      this.EditCheckBoxActive.TabIndex = 124;
      this.EditCheckBoxActive.Tag = "";
      this.EditCheckBoxActive.Text = global::A.W.A(6128);
      // 
      // EditTextBoxName
      // 
      this.EditTextBoxName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.EditTextBoxName.Location = new System.Drawing.Point(10, 37);
      this.EditTextBoxName.Name = "EditTextBoxName";
      this.EditTextBoxName.Size = new System.Drawing.Size(207, 24);
      this.EditTextBoxName.TabIndex = 126;
      // 
      // UltraLabel4
      // 
      this.UltraLabel4.Location = new System.Drawing.Point(10, 18);
      this.UltraLabel4.Name = "UltraLabel4";
      this.UltraLabel4.Size = new System.Drawing.Size(268, 19);
      this.UltraLabel4.TabIndex = 127;
      this.UltraLabel4.Tag = "";
      this.UltraLabel4.Text = global::A.W.A(137455);
      // 
      // _Panel_AvailableGridAndLabel
      // 
      this._Panel_AvailableGridAndLabel.Controls.Add(this.AvailableGrid);
      this._Panel_AvailableGridAndLabel.Controls.Add(this.UltraPictureBox1);
      this._Panel_AvailableGridAndLabel.Dock = System.Windows.Forms.DockStyle.Left;
      this._Panel_AvailableGridAndLabel.Location = new System.Drawing.Point(0, 0);
      this._Panel_AvailableGridAndLabel.Name = "_Panel_AvailableGridAndLabel";
      this._Panel_AvailableGridAndLabel.Size = new System.Drawing.Size(480, 572);
      this._Panel_AvailableGridAndLabel.TabIndex = 2;
      // 
      // AvailableGrid
      // 
      this.AvailableGrid.Cursor = System.Windows.Forms.Cursors.Default;
      this.AvailableGrid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
      this.AvailableGrid.Dock = System.Windows.Forms.DockStyle.Bottom;
      this.AvailableGrid.Location = new System.Drawing.Point(0, 184);
      this.AvailableGrid.Name = "AvailableGrid";
      this.AvailableGrid.Size = new System.Drawing.Size(480, 388);
      this.AvailableGrid.TabIndex = 0;
      this.AvailableGrid.Text = global::A.W.A(137269);
      this.AvailableGrid.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.AvailableGrid_InitializeRow);
      this.AvailableGrid.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.AvailableGrid_ClickCellButton);
      this.AvailableGrid.MouseDown += new System.Windows.Forms.MouseEventHandler(this.AvailableGrid_MouseDown);
      // 
      // UltraPictureBox1
      // 
      this.UltraPictureBox1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.UltraPictureBox1.BorderShadowColor = System.Drawing.Color.Empty;
      this.UltraPictureBox1.Location = new System.Drawing.Point(0, 129);
      this.UltraPictureBox1.Name = "UltraPictureBox1";
      this.UltraPictureBox1.Size = new System.Drawing.Size(480, 58);
      this.UltraPictureBox1.TabIndex = 131;
      // 
      // _UltraToolbarsDockArea_Left
      // 
      this._UltraToolbarsDockArea_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
      this._UltraToolbarsDockArea_Left.BackColor = System.Drawing.SystemColors.Control;
      this._UltraToolbarsDockArea_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
      this._UltraToolbarsDockArea_Left.ForeColor = System.Drawing.SystemColors.ControlText;
      this._UltraToolbarsDockArea_Left.Location = new System.Drawing.Point(0, 43);
      this._UltraToolbarsDockArea_Left.Name = "_UltraToolbarsDockArea_Left";
      this._UltraToolbarsDockArea_Left.Size = new System.Drawing.Size(0, 572);
      this._UltraToolbarsDockArea_Left.ToolbarsManager = this.utmMain;
      // 
      // _UltraToolbarsDockArea_Right
      // 
      this._UltraToolbarsDockArea_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
      this._UltraToolbarsDockArea_Right.BackColor = System.Drawing.SystemColors.Control;
      this._UltraToolbarsDockArea_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
      this._UltraToolbarsDockArea_Right.ForeColor = System.Drawing.SystemColors.ControlText;
      this._UltraToolbarsDockArea_Right.Location = new System.Drawing.Point(712, 43);
      this._UltraToolbarsDockArea_Right.Name = "_UltraToolbarsDockArea_Right";
      this._UltraToolbarsDockArea_Right.Size = new System.Drawing.Size(0, 572);
      this._UltraToolbarsDockArea_Right.ToolbarsManager = this.utmMain;
      // 
      // _UltraToolbarsDockArea_Top
      // 
      this._UltraToolbarsDockArea_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
      this._UltraToolbarsDockArea_Top.BackColor = System.Drawing.SystemColors.Control;
      this._UltraToolbarsDockArea_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
      this._UltraToolbarsDockArea_Top.ForeColor = System.Drawing.SystemColors.ControlText;
      this._UltraToolbarsDockArea_Top.Location = new System.Drawing.Point(0, 0);
      this._UltraToolbarsDockArea_Top.Name = "_UltraToolbarsDockArea_Top";
      this._UltraToolbarsDockArea_Top.Size = new System.Drawing.Size(712, 43);
      this._UltraToolbarsDockArea_Top.ToolbarsManager = this.utmMain;
      // 
      // _UltraToolbarsDockArea_Bottom
      // 
      this._UltraToolbarsDockArea_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
      this._UltraToolbarsDockArea_Bottom.BackColor = System.Drawing.SystemColors.Control;
      this._UltraToolbarsDockArea_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
      this._UltraToolbarsDockArea_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
      this._UltraToolbarsDockArea_Bottom.Location = new System.Drawing.Point(0, 615);
      this._UltraToolbarsDockArea_Bottom.Name = "_UltraToolbarsDockArea_Bottom";
      this._UltraToolbarsDockArea_Bottom.Size = new System.Drawing.Size(712, 0);
      this._UltraToolbarsDockArea_Bottom.ToolbarsManager = this.utmMain;
      // 
      // EditErrorProvider
      // 
      this.EditErrorProvider.ContainerControl = this;
      // 
      // TaskGroupsForm
      // 
      this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
      this.ClientSize = new System.Drawing.Size(712, 615);
      this.Controls.Add(this.pnlContainer);
      this.Controls.Add(this._UltraToolbarsDockArea_Left);
      this.Controls.Add(this._UltraToolbarsDockArea_Right);
      this.Controls.Add(this._UltraToolbarsDockArea_Bottom);
      this.Controls.Add(this._UltraToolbarsDockArea_Top);
      this.MaximumSize = new System.Drawing.Size(1152, 652);
      this.MinimumSize = new System.Drawing.Size(624, 652);
      this.Name = global::A.W.A(137822);
      this.ShowInTaskbar = false;
      this.Text = global::A.W.A(137822);
      this.Load += new System.EventHandler(this.TaskGroupsForm_Load);
      this.Closing += new System.ComponentModel.CancelEventHandler(this.TaskGroupsForm_Closing);
      this.SizeChanged += new System.EventHandler(this.TaskGroupsForm_SizeChanged);
      ((System.ComponentModel.ISupportInitialize)(this.utmMain)).EndInit();
      this.pnlContainer.ResumeLayout(false);
      this._Panel_GridAndLabel.ResumeLayout(false);
      this._Panel_GridAndLabel.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.AssignedGrid)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.EditTextBoxNote)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.EditCheckBoxActive)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.EditTextBoxName)).EndInit();
      this._Panel_AvailableGridAndLabel.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.AvailableGrid)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.EditErrorProvider)).EndInit();
      this.ResumeLayout(false);

    }
#endregion
		#region Form load, event and support functions
		/// <summary>
    /// 
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void TaskGroupsForm_Load(object sender, System.EventArgs e)
    {
      //*STANDARD LOAD ROUTINE * */

      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
      // Hidden while grids, bindings and rights are set up, and shown again at the end, so the
      // half-built layout is never drawn.
      this.Visible = false;

      this.Icon = A.B.Task16icon;

      UltraPictureBox1.Image = A.B.GreenRightArrow16;


      // A rights level below 2 for this key shows a message and closes the form. The return skips
      // the rest of Load, so the DataSet and bindings are never built.
      if (AyaBizUtils.Right(A.W.A(137851)) < 2)
      {
        MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText(A.W.A(7897)), Util._ControlText.GetLocalizedText(A.W.A(137884))));
        this.Close();
        return;
      }

      //Create a table to house the grid data
      ds = new System.Data.DataSet();
      // The three columns are a string, a Guid and a bool. Their keys are used again when rows are
      // filled and when cells are read in the click and InitializeRow handlers.
      System.Data.DataTable t = ds.Tables.Add();
      System.Data.DataColumn c = ds.Tables[0].Columns.Add(A.W.A(137907), typeof(string));
      System.Data.DataColumn c1 = ds.Tables[0].Columns.Add(A.W.A(9769), typeof(System.Guid));
      ds.Tables[0].Columns.Add(A.W.A(8900), typeof(bool));

      LoadAvailableTasksDataTableGridData();

      // Binding creates Bands[0] with a column for each table column, and the lookups by key below
      // depend on that.
      AvailableGrid.DataSource = ds;

      //Things to do to hide and sezzyfy the display
      AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(9769)].Hidden = true;
      // Hidden, but AvailableGrid_InitializeRow still reads it to gray out inactive rows.
      AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(8900)].Hidden = true;
      // The visible string column is read-only, and its header shows an icon in place of a
      // caption.
      AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(137907)].CellActivation = Activation.NoEdit;
      AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(137907)].Header.Caption = "";
      AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(137907)].Header.Appearance.Image = A.B.Task16;
      AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(137907)].Header.Appearance.ImageHAlign = HAlign.Center;

      // This column exists only in the grid layout, not in the table. Its cells show as buttons
      // that raise ClickCellButton, and its header is what AvailableGrid_MouseDown checks for the
      // add-all action.
      UltraGridColumn AddSelectedTaskToTaskGroupButton = AvailableGrid.DisplayLayout.Bands[0].Columns.Add(A.W.A(131470), Util._ControlText.GetLocalizedText(A.W.A(131477)));
      AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(131470)].Header.Caption = "";
      AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(131470)].Style = ColumnStyle.Button;
      AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(131470)].CellButtonAppearance.Image = A.B.GreenRightArrow16;
      AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(131470)].CellButtonAppearance.ImageHAlign = HAlign.Center;
      AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(131470)].CellButtonAppearance.ImageVAlign = VAlign.Middle;
      AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(131470)].Header.Appearance.Image = A.B.GreenRightArrow16;
      AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(131470)].Header.Appearance.ImageHAlign = HAlign.Center;
      // Width, MinWidth and MaxWidth are all 24, which keeps the button column at a fixed width.
      AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(131470)].Width = 24;
      AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(131470)].MinWidth = 24;
      AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(131470)].MaxWidth = 24;

      AvailableGrid.DisplayLayout.Bands[0].Override.RowSelectors = DefaultableBoolean.False;
      AvailableGrid.DisplayLayout.Bands[0].Override.CellPadding = 0;
      AvailableGrid.DisplayLayout.Bands[0].Override.DefaultRowHeight = 22;

      // Uses the same key as SaveFormCustomization in the Closing handler, so the layout saved on
      // close is restored here.
      Util.LoadFormCustomization(A.W.A(137916), this, utmMain, false);

      // The order matters. The combo is filled first. SetupBindings binds AssignedGrid, which
      // gives it the band whose columns SetupAssignedGrid configures by key. The rights come last
      // so their visibility and enabled settings are the final ones.
      ResetTaskGroupFormField();
      SetupBindings();
      SetupAssignedGrid();
      //Set rights!
      setTaskGroupRights();

      //specific helper for the insert menu
      Util.LocalizeHelperInsertMenu(utmMain, this);


      //Localize all controls wtih text!
      Util.Localize(this);

      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;

      // Removed again in the Closing handler. Application.Idle is a static event, so without the
      // removal it would keep calling this form after it closes.
      System.Windows.Forms.Application.Idle += this.TaskGroupsForm_Idle;

      //open the form!
      this.Visible = true;
    }

    /// <summary>
    /// Event to fire as we close
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void TaskGroupsForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
    {
      // When _Closing is true, SaveChanges has already dealt with the record and then called
      // Close, so there is nothing to prompt for.
      if (!_Closing)
      {
        // PromptToSave returns false when the user cancels, or refuses to throw away changes that
        // break rules; cancelling the event keeps the form open.
        if (!SaveChanges(RecordActionType.PromptToSave))
        {
          e.Cancel = true;
          return;
        }
      }

      System.Windows.Forms.Application.Idle -= this.TaskGroupsForm_Idle;
      //Save external state to file
      Util.SaveFormCustomization(A.W.A(137916), this, utmMain, false);
    }

    /// <summary>
    /// Splits the client width between the two panels. Example: a DisplayRectangle width of 712
    /// gives 356 to each panel and 306 to each grid's text column.
    /// </summary>
    private void TaskGroupsForm_SizeChanged(object sender, EventArgs e)
    {
      int half = 0;
      half = (this.DisplayRectangle.Width / 2);
      _Panel_AvailableGridAndLabel.Width = half;
      _Panel_GridAndLabel.Width = half;
      // The Exists checks cover a size change that arrives before a grid is bound and so has no
      // such column.
      if (AvailableGrid.DisplayLayout.Bands[0].Columns.Exists(A.W.A(137907)))
      {
        AvailableGrid.DisplayLayout.Bands[0].Columns[A.W.A(137907)].Width = half - 50;
      }
      // The text column in AssignedGrid uses a different key from the one in AvailableGrid.
      if (AssignedGrid.DisplayLayout.Bands[0].Columns.Exists(A.W.A(137937)))
      {
        AssignedGrid.DisplayLayout.Bands[0].Columns[A.W.A(137937)].Width = half - 50;
      }
    }

    /// <summary>
    /// Handle tool clicks
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void OnToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
    {

      //Use the key not the caption (which depends on current language choice!)
      //
      // ApplicationText.SaveAndExit
      // ApplicationText.History
      // ApplicationText.SaveOnly
      // ApplicationText.SaveAndNew
      // ApplicationText.Exit
      // ApplicationText.Delete
      //

      Infragistics.Win.UltraWinToolbars.ToolBase tool = e.Tool;

      string key = tool.Key;

      // Dispatch uses the tool key, because the caption changes with the UI language.
      if (key != null)
      {
        if (TaskGroupsForm.keyActionMapping == null)
          TaskGroupsForm.keyActionMapping = new Dictionary<string, int>(7)
          {
            { A.W.A(4730), 0 },
            { A.W.A(1468), 1 },
            { A.W.A(5012), 2 },
            { A.W.A(4969), 3 },
            { A.W.A(5090), 4 },
            { A.W.A(5049), 5 },
            { A.W.A(137269), 6 },
          };

        int num;
        // Keys not in the map, such as the combo tool's key, are ignored here; combo selections
        // are handled in utmMain_ToolValueChanged.
        if (TaskGroupsForm.keyActionMapping.TryGetValue(key, out num))
        {
          bool bCancel;
          RecordHistoryForm fm;
          switch (num)
          {
            case 0:  //Save and Exit  ApplicationText.SaveAndExit

              // The returned flag is not used; SaveChanges closes the form itself when the save
              // goes through.
              bCancel = SaveChanges(RecordActionType.SaveAndExit);
              break;

            case 1:  //History ApplicationText.History
              // The history dialog gets the creator and modifier IDs with their date strings, and
              // it is disposed once it returns.
              Guid historyModified = _TaskGroup.Modifier;
              Guid historyCreator = _TaskGroup.Creator;
              string historyModifiedDate = _TaskGroup.Modified;
              string historyCreatedDate = _TaskGroup.Created;
              fm = new RecordHistoryForm(historyCreator, historyModified, historyCreatedDate, historyModifiedDate);
              System.Windows.Forms.DialogResult result = fm.ShowDialog();
              fm.Dispose();
              break;

            case 2:  // ApplicationText.SaveOnly

              bCancel = SaveChanges(RecordActionType.SaveOnly);
              break;

            case 3:  // ApplicationText.SaveAndNew

              bCancel = SaveChanges(RecordActionType.SaveAndNew);
              break;

            case 4:  // ApplicationText.Exit

              // Close runs the Closing handler, and with _Closing still false that handler prompts
              // to save pending changes.
              this.Close();
              break;

            case 5:  //Delete ApplicationText.Delete
              //Note DeleteAndExit will only Continue/return true if user wants it(prompting included)
              bCancel = SaveChanges(RecordActionType.DeleteAndExit);
              break;

						case 6:
							// Opens a list editor over all tasks. If the editor reports changes,
							// both the assigned grid's dropdown list and the available table are
							// reloaded so new or renamed tasks show up.
							GenericListForm f6 = new GenericListForm();
							Tasks currentItems = Tasks.GetItems();
							f6.GridDataSource = currentItems;
							f6.ShowDialog();
							if (f6.ChangesMade)
							{
								//get latest
								EditComboBoxTaskPickList_SetList();
								LoadAvailableTasksDataTableGridData();
							}
						break;

          }
        }
      }
    }//end OnToolClick

    private void utmMain_ToolValueChanged(object sender, Infragistics.Win.UltraWinToolbars.ToolEventArgs e)
    {
      //User selected an item from the combo tool directly, go to it:
      // A cleared combo, or typed text that matches no group, holds no Guid: nothing to go to.
      if (!(((Infragistics.Win.UltraWinToolbars.ComboBoxTool)e.Tool).Value is Guid)) return;
      Guid gDat = (Guid)((Infragistics.Win.UltraWinToolbars.ComboBoxTool)e.Tool).Value;
      // Guid.Empty is the no-selection entry added by ResetTaskGroupFormField, so choosing it
      // changes nothing.
      if (gDat != Guid.Empty)
      {
        //Save first if need be:
        bool bCancel = (_TaskGroup.IsSavable || !_TaskGroup.IsDirty || Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes) && SaveChanges(RecordActionType.SaveOnly);
        if (!bCancel)
          return;
        // Loads the chosen group, rebinds every control to the new instance and refreshes the
        // available list.
        _TaskGroup = TaskGroup.GetItem(gDat);
        SetupBindings();
        LoadAvailableTasksDataTableGridData();
      }
    }//end ToolValueChanged
		
		private void TaskGroupsForm_Idle( object sender, System.EventArgs e )
		{
			// Idle fires each time the message queue empties, so the Save button and the title
			// follow edits without any per-field events.
			SetToolEnabling();
		}
    #endregion

    #region Form Setup and enable/disable specific
    /// <summary>
    /// Must be set before the form is shown, because Load and the binding code use the object
    /// straight away.
    /// </summary>
    public TaskGroup TaskGroupToEdit
    {
      get { return _TaskGroup; }
      set { _TaskGroup = value; }
    }

    /// <summary>
    /// True after any successful save or delete during this session of the form.
    /// </summary>
    public bool ChangesMade
    {
      get { return _FormChangesMade; }
    }
    public bool SelectedItemDeleted
    {
      get { return _SelectedItemDeleted; }
    }

    /// <summary>
    /// Save form data to object
    /// </summary>
    /// <returns></returns>
    /// 
    private bool SaveChanges(RecordActionType rat)
    {
      //Microbug!  when user has an entry in a form field which is tied to the record and then hits a toolbar button to exit, 
      //getRow isn't called and the update is never moved back to the data object 
      //here's a kludge: if still has focus set focus to something else then back to the grid to force it, then save as usual....
      //set focus elsewhere to force update in case it's focused
      bool bFocusSet = UltraLabel4.Focus();

      // Returns true when the action went through or there was nothing to do, and false when the
      // user cancelled; the callers keep the form open on false.
      switch (rat)
      {
        case RecordActionType.DeleteAndExit:
          if (Util.PromptForDelete() == DialogResult.Yes)
          {
            try
            {
              // A failure is reported, and returning false keeps the form open with the record
              // intact.
              TaskGroup.DeleteItem(_TaskGroup.ID);
            }
            catch (System.Exception e)
            {
              Util.ReportSQLError(e);
              return false;
            }

            // _Closing is set before Close so the Closing handler does not ask to save an object
            // that was just deleted.
            _Closing = true;
            this.Close();
            _FormChangesMade = true;
            _SelectedItemDeleted = true;
            return true;
          }
          else
          {
            return false;//cancels
          }

        case RecordActionType.SaveAndExit:
          if (_TaskGroup.IsSavable)
          {
            // In CSLA, ApplyEdit commits the pending edit level so that Save persists the current
            // values.
            _TaskGroup.ApplyEdit();
            BusinessBase tgNew = _TaskGroup.Save();
            _Closing = true;
            _FormChangesMade = true;
            this.Close();
            return true;
          }
          else
          {
            //Was there changes that were unsavable?
            if (_TaskGroup.IsDirty)
            {
              // When the user agrees to discard the invalid changes, the form closes without
              // saving.
              if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
              {
                _Closing = true;
                this.Close();
                return true;
              }
              else
              {
                //don't close form
                return false;
              }
            }
            else
            {
              //no changes to cancel so just close it
              _Closing = true;
              this.Close();
              return true;
            }
          }

        case RecordActionType.SaveAndNew:
          if (_TaskGroup.IsSavable)
          {
            _TaskGroup.ApplyEdit();
            // After the save, a fresh object is bound and the combo is refilled, so the group just
            // saved appears in the selector.
            BusinessBase tgNew = _TaskGroup.Save();            
            CreateNew();
            ResetTaskGroupFormField();
            _FormChangesMade = true;
            return true;
          }
          else
          {
            //Was there changes that were unsavable?
            if (_TaskGroup.IsDirty)
            {
              if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
              {
                // Discarding the invalid changes starts a new record without refilling the combo.
                CreateNew();
                return true;
              }
              else
              {
                return false;//don't create new one
              }
            }
            else
            {
              //user probably just pressed save and navigate new but no changes were actually made
              CreateNew();
              return true;
            }
          }

        case RecordActionType.SaveOnly:
         
          if (_TaskGroup.IsSavable)
          {            
            _TaskGroup.ApplyEdit();
            // In CSLA, Save returns a new instance. It is stored back here and rebound, because
            // the bindings and the broken-rules handler still point at the old one.
            _TaskGroup = (TaskGroup)_TaskGroup.Save();
            SetupBindings();
            ResetTaskGroupFormField();
            _FormChangesMade = true;
          }
          // Returns true even when the object was not savable and nothing was saved.
          return true;

        case RecordActionType.PromptToSave:
          // A record with no changes falls straight through to true with no prompt.
          if (_TaskGroup.IsDirty)
          {
            DialogResult DR;
            DR = Util.PromptForSave();
            if (DR == DialogResult.Cancel)
            {
              return false;
            }
            if (DR == DialogResult.Yes)
            {
              if (_TaskGroup.IsSavable)
              {
                _TaskGroup.ApplyEdit();
                // The returned instance is not kept, because this path ends with the form closing.
                _TaskGroup.Save();
                _FormChangesMade = true;
                return true;
              }
              else
              {
                //Was there changes that were unsavable?
                if (_TaskGroup.IsDirty)
                {
                  if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                  {
                    return true;
                  }
                  else
                  {
                    //don't close form
                    return false;
                  }
                }
              }
            }
            //if no prompted... and hit no fall thru to the return true at the bottom
          }
          return true;
      }
      // Only a RecordActionType value with no case above reaches this line.
      return false;
    }

    private void CreateNew()
    {

      //*MICROSOFT RECOMMENDS THE CATCH ALL TRY/CATCH BE CALLED FROM THE GUI LEVEL FOR ANY OPERATIONS THAT 
      //  CALL EXTERNAL MACHINES EITHER FILE SERVERS OR SQL SERVERS
      //  SO THAT THEY CAN BE HANDLED GENTLY - SEE MSDN ARTICLE "CUSTOMIZE ADO.NET EXCEPTION HANDLING" 
      //  http://msdn.microsoft.com/library/en-us/dnbda/html/exceptdotnet.asp

      try
      {       
				// Only the bindings are redone here; SaveAndNew calls ResetTaskGroupFormField
				// itself after this.
				_TaskGroup = TaskGroup.NewItem();
        SetupBindings();
      }
      catch (System.Exception exc)
      {
        // On failure the message and source are shown, and the previous object stays bound.
        System.Windows.Forms.MessageBox.Show(exc.Message + A.W.A(335) + exc.Source);
      }
    }

    private void SetupAssignedGrid()
    {
      AssignedGrid.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortMulti;
      AssignedGrid.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
      // Uses the same key as the hidden bool column of the available table.
      AssignedGrid.DisplayLayout.Bands[0].Columns[A.W.A(138002)].Hidden = true;
      AssignedGrid.DisplayLayout.Bands[0].Columns[A.W.A(8900)].Hidden = true;

      //securityLevel of user affects which buttons and events
      Util.GridPreLocalize(A.W.A(137907), AssignedGrid.DisplayLayout.Bands[0]);
      Util.GridHideEditableBizObjectInternalFields(AssignedGrid);

      //Push events are determined by security level or if record is null
      if (AyaBizUtils.Right(A.W.A(137950)) > 3)
      {
        Util.GridAddDeleteButton(AssignedGrid);
      }
      else
      {
        Util.GridRemoveDeleteButton(AssignedGrid);
      }

      //CUSTOM GRID FORMATTING
      AssignedGrid.DisplayLayout.Bands[0].Override.RowSelectors = DefaultableBoolean.False;
      AssignedGrid.DisplayLayout.Bands[0].Override.CellPadding = 0;
      AssignedGrid.DisplayLayout.Bands[0].Override.DefaultRowHeight = 22;

      // The task column is read-only in place. EditComboBoxTaskPickList_SetList then gives it a
      // value list so it shows names.
      AssignedGrid.DisplayLayout.Bands[0].Columns[A.W.A(137937)].CellActivation = Activation.NoEdit;
      AssignedGrid.DisplayLayout.Bands[0].Columns[A.W.A(137937)].Header.Caption = "";
      AssignedGrid.DisplayLayout.Bands[0].Columns[A.W.A(137937)].Header.Appearance.Image = A.B.Task16;
      AssignedGrid.DisplayLayout.Bands[0].Columns[A.W.A(137937)].Header.Appearance.ImageHAlign = HAlign.Center;


      Util.LocalizeGrid(AssignedGrid);
      EditComboBoxTaskPickList_SetList();
      return;
    }
    /// <summary>
    /// TaskGroup object ValueList
    /// </summary>
    private void EditComboBoxTaskPickList_SetList()
    {

      // Maps each task ID to its name, so the bound ID cells in AssignedGrid display as names.
      Infragistics.Win.ValueList vlst = new Infragistics.Win.ValueList();
      TaskPickList taskPickItems = TaskPickList.GetList();
      foreach (TaskPickList.TaskPickListInfo inf in taskPickItems)
      {
        vlst.ValueListItems.Add(inf.ID, inf.Name);
      }
      vlst.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
      AssignedGrid.DisplayLayout.Bands[0].Columns[A.W.A(137937)].ValueList = vlst;
      // DropDownValidate accepts only entries that are in the value list.
      AssignedGrid.DisplayLayout.Bands[0].Columns[A.W.A(137937)].Style = ColumnStyle.DropDownValidate;
      AssignedGrid.DisplayLayout.Bands[0].Columns[A.W.A(137937)].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
    }

    /// <summary>
    /// Pick Button Assigned
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void AvailableGrid_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
    {
      //Transfer selected item from left to right
      Guid gSelected = (Guid)e.Cell.Row.Cells[A.W.A(9769)].Value;

      //Check for item already in Assigned Grid
      foreach (TaskGroupTask tgCD in _TaskGroup.Tasks)
      {
        // A task already in the group is skipped, so each task appears at most once.
        if (tgCD.TaskID == gSelected)
        {
          return;
        }
      }

      //Now add it 
      TaskGroupTask tgCD1 = _TaskGroup.Tasks.Add(_TaskGroup);
      // The child is added to the collection first and then given its task ID; the bound
      // AssignedGrid shows it.
      tgCD1.TaskID = gSelected;

    }


    /// <summary>
    /// Header button click adds all available items
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void AvailableGrid_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
    {
      // Gives the key of the column whose header was clicked, or null when no header was hit.
      string sColumnKey = Util.HeaderClicked(AvailableGrid, e);
      // Only a click on the button column's header adds everything.
      if (sColumnKey == null || sColumnKey != A.W.A(131470))
        //right clicked or not on specific UItem header
        return;

      UltraGridRow UR1;
      bool bFound = false;
      RowEnumerator ure = AvailableGrid.Rows.GetEnumerator();
      while (ure.MoveNext())
      {
        UR1 = (UltraGridRow)ure.Current;
        // Each available row is checked against every assigned task. Example: with three rows, one
        // of them already assigned, two tasks get added.
        Guid CD = (Guid)UR1.Cells[A.W.A(9769)].Value;
        bFound = false;
        foreach (TaskGroupTask tgCD in _TaskGroup.Tasks)
        {
          if (tgCD.TaskID == CD)//if they equal already in the gridcollection
          {
            bFound = true;
            break;
          }
        }
        if (bFound)
          continue;

        //not found so add it
        TaskGroupTask tgCD1 = _TaskGroup.Tasks.Add(_TaskGroup);
        tgCD1.TaskID = CD;

      }//whileureitr

    }

    private void AssignedGrid_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
    {

    }
    #endregion

    #region Grid astuff
    /// <summary>
    /// btnXClicked callback
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void AssignedGrid_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
    {
      //when've the buttons been clicked
      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
      // Reads the row's Guid column, whose key matches the ID column of the available table.
      Guid gSelected = (Guid)e.Cell.Row.Cells[A.W.A(9769)].Value;

      try
      {
        // Removes the child by task ID; any exception is caught and ignored.
        _TaskGroup.Tasks.Remove(gSelected);
        return;
      }
      catch
      {
        return;
      }
    }
    /// <summary>
    /// 
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void AvailableGrid_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
    {
      //----------
      //Gray's inactive items in grids 
      //used on both grids
      //----------
      if(!(bool)e.Row.Cells[A.W.A(8900)].Value)
      {
        // Rows whose bool value is false are drawn in the system gray text color; the cast expects
        // a non-null bool.
        e.Row.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
      }
    }

    private void AssignedGrid_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
    {
      //----------
      //Gray's inactive items in grids 
      //used on both grids
      //----------
      if (!(bool)e.Row.Cells[A.W.A(8900)].Value)
      {
        // Same graying rule as the available grid, applied to assigned rows.
        e.Row.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
      }
    }
    #endregion


    /// <summary>
    /// Empties the table and refills it from TaskPickList. It runs on load, after the task list
    /// editor reports changes, and after switching groups.
    /// </summary>
    private void LoadAvailableTasksDataTableGridData()
    {
      //Clear all rows
      ds.Tables[0].Rows.Clear();
      //Load
      DataRow dr;
      foreach (TaskPickList.TaskPickListInfo inf in TaskPickList.GetList())
      {
        dr = ds.Tables[0].NewRow();
        dr[A.W.A(137907)] = inf.Name;
        dr[A.W.A(9769)] = inf.ID;
        dr[A.W.A(8900)] = inf.Active;
        ds.Tables[0].Rows.Add(dr);
      }
    }

    /// <summary>
    /// Fill the selection combo and select the current item
    /// </summary>
    private void ResetTaskGroupFormField()
    {
			Infragistics.Win.UltraWinToolbars.ComboBoxTool T = (Infragistics.Win.UltraWinToolbars.ComboBoxTool)utmMain.Tools[A.W.A(137222)];
			T.AutoComplete = true;
      // Cleared first so repeated calls do not pile up duplicate entries.
      T.ValueList.ValueListItems.Clear();
			GenericNVList l = GenericNVList.GetList(A.W.A(138025), A.W.A(10003), A.W.A(10010), true, false, false);
      for (int x = 0; x < l.Count; x++)
      {
				// Each key is turned into a Guid through its string form, so the item values can
				// be compared with _TaskGroup.ID below.
				T.ValueList.ValueListItems.Add(new System.Guid(l.BindableList[x].Key.ToString()), l.BindableList[x].Value.ToString() );
      }
      //Add
      ValueListItem gvli = T.ValueList.ValueListItems.Add(System.Guid.Empty,Util.NoSelectionString );
      // A saved group is looked up by ID and selected. Setting gvli to null stops the no-selection
      // entry from overriding that choice.
      if ( !_TaskGroup.IsNew )
      {
        foreach (ValueListItem vli in T.ValueList.ValueListItems)
        {
          if ((System.Guid)vli.DataValue == _TaskGroup.ID)
          {
            //Now set the selected item
            T.SelectedItem = vli;
            gvli = null;
            break;
          }
        }
      }
      // A new group, or a group not found in the list, leaves the no-selection entry selected.
      if (gvli != null)
          T.SelectedItem = gvli;
      T.ValueList.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;


    }
    private void SetupBindings()
    {
      // Listens to the current object's broken rules so the error icons update whenever the rules
      // change.
      _TaskGroup.GetBrokenRulesCollection().ListChanged += BrokenRulesListChanged;
      Util.BindField(EditTextBoxName, A.W.A(3803), _TaskGroup, A.W.A(4183));
      Util.BindField(EditTextBoxNote, A.W.A(3803), _TaskGroup, A.W.A(37964));
      Util.BindField(AssignedGrid, A.W.A(11671), _TaskGroup, A.W.A(137991));
      Util.BindField(EditCheckBoxActive,A.W.A(4041),_TaskGroup,A.W.A(8900));      
      Util.BindField(checkActiveAssigned, A.W.A(4041), _TaskGroup, A.W.A(4056));
      // Called once right away so the error icons match the object's state before any edit.
      BrokenRulesListChanged(null,null);

    }

    private void BrokenRulesListChanged( object sender, System.ComponentModel.ListChangedEventArgs e )
    {
      Util.BrokenRuleFeedback(this, _TaskGroup, EditErrorProvider);
    }

    /// <summary>
    /// Set state of edit controls and toolbar controls depending on state of the form
    /// </summary>
    private void SetToolEnabling()
    {
      // Save is enabled only while the object is savable, and the title bar shows the group's
      // name.
      this.utmMain.Tools[A.W.A(5012)].SharedProps.Enabled = _TaskGroup.IsSavable;      
      this.Text = _TaskGroup.Name;
      if (_ApplyFormCustomization)
      {
        //form load - prevent recursion of formresize
        _ApplyFormCustomization = false;
      }
    }
    private void setTaskGroupRights()
    {

      // Delete shows only at a rights level of exactly 4. The save tools and the edit fields need
      // a level above 2.
      this.utmMain.Tools[A.W.A(5049)].SharedProps.Visible = (AyaBizUtils.Right(A.W.A(137851)) == 4);
      this.utmMain.Tools[A.W.A(4730)].SharedProps.Visible = AyaBizUtils.Right(A.W.A(137851)) > 2;
      this.utmMain.Tools[A.W.A(4969)].SharedProps.Visible = AyaBizUtils.Right(A.W.A(137851)) > 2;
      this.utmMain.Tools[A.W.A(5012)].SharedProps.Visible = AyaBizUtils.Right(A.W.A(137851)) > 2;
      // The Exit tool is always hidden; the window can still be closed through the hotkey or the
      // window frame.
      this.utmMain.Tools[A.W.A(5090)].SharedProps.Visible = false;
      this.EditTextBoxName.Enabled = AyaBizUtils.Right(A.W.A(137851)) > 2;
      this.EditTextBoxNote.Enabled = AyaBizUtils.Right(A.W.A(137851)) > 2;
      this.EditCheckBoxActive.Enabled = AyaBizUtils.Right(A.W.A(137851)) > 2;

      // A rights level below 3 for the second key disables both grids, which blocks adding and
      // removing tasks.
      if (AyaBizUtils.Right(A.W.A(137950)) < 3)
      {
        AssignedGrid.Enabled = false;
        AvailableGrid.Enabled = false;
      }

      //done rights

    }

		/// <summary>
		/// Keys pressed with no modifier go straight to default handling. With a modifier,
		/// Util.HotKeys maps the key to an action, and only CloseForm is handled; it closes through
		/// the normal Closing prompt.
		/// </summary>
		protected override bool ProcessCmdKey(ref System.Windows.Forms.Message msg, System.Windows.Forms.Keys keyData)
    {
      //if standard esc return default behaviour
      if (System.Windows.Forms.Control.ModifierKeys == System.Windows.Forms.Keys.None)
      { return base.ProcessCmdKey(ref msg, keyData); }
      
      switch (Util.HotKeys(keyData))
      {
        case HotKeyAction.CloseForm:
          this.Close();
          return true;
      }
      //All other keys default behaviour
      return base.ProcessCmdKey(ref msg, keyData);
    }

  }//end class TaskGroupForm
}//end namespace
