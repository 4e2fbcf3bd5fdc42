/*
 * Shows the documents attached to one object in a grid bound to an AssignedDocs collection. The
 * user can add entries through a file dialog, drag-and-drop or the grid's add row, and can open
 * the active entry. The caller sets DocsToEdit, RootObjectType, ExactObjectType and RootObjectID
 * before the form loads. Load then restores saved customization and calls Init to bind and shape
 * the grid, and Closing commits edits and saves the layout. row_AddIcon picks a small icon for
 * each row from its path, both when the grid initializes a row and after files are added.
 */
namespace GarroNex 
{
	using Infragistics.Win.UltraWinToolbars;
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using System.Data.SqlClient;
	using Infragistics.Win.UltraWinGrid;
	using System.IO;

	/// <summary>
	/// Docs Form.
	/// </summary>
	public class DocsForm : System.Windows.Forms.Form 
	{
		#region Designer
		private Infragistics.Win.UltraWinGrid.UltraGrid ultraGridForFormInfo;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbarsManager;
		private System.Windows.Forms.Panel panelForFormInfo;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FormInfo_Toolbars_Dock_Area_Left;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FormInfo_Toolbars_Dock_Area_Right;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FormInfo_Toolbars_Dock_Area_Top;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FormInfo_Toolbars_Dock_Area_Bottom;
		private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private System.Windows.Forms.HelpProvider helpProvider;
		
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		public DocsForm()
		{
			InitializeComponent();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar(global::A.W.A(56270));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolInsertDocs = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(56283));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolForInfo = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(56320));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolHelpGoESHere = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(56320));
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(56283));
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			this.ultraGridForFormInfo = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.toolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this.panelForFormInfo = new System.Windows.Forms.Panel();
			this._FormInfo_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._FormInfo_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._FormInfo_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._FormInfo_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
			this.helpProvider = new System.Windows.Forms.HelpProvider();
			((System.ComponentModel.ISupportInitialize)(this.ultraGridForFormInfo)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).BeginInit();
			this.panelForFormInfo.SuspendLayout();
			this.SuspendLayout();
			// 
			// ultraGridForFormInfo
			// 
			this.ultraGridForFormInfo.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ultraGridForFormInfo.Location = new System.Drawing.Point(0, 0);
			this.ultraGridForFormInfo.Name = global::A.W.A(9303);
			this.ultraGridForFormInfo.Size = new System.Drawing.Size(656, 274);
			this.ultraGridForFormInfo.TabIndex = 0;
			this.ultraGridForFormInfo.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.ultraGridForFormInfo_InitializeRow);
			this.ultraGridForFormInfo.BeforeRowInsert += new Infragistics.Win.UltraWinGrid.BeforeRowInsertEventHandler(this.ultraGridForFormInfo_BeforeRowInsert);
			// 
			// toolbarsManager
			// 
			this.toolbarsManager.DesignerFlags = ((short)(1));
			this.toolbarsManager.DockWithinContainer = this;
			this.toolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			this.toolbarsManager.ShowFullMenusDelay = 500;
			ultraToolbar1.DockedColumn = 0;
			ultraToolbar1.DockedRow = 0;
			Infragistics.Win.UltraWinToolbars.NonInheritedTools NonInheritedTools0 = ultraToolbar1.NonInheritedTools;
			Infragistics.Win.UltraWinToolbars.ToolBase[] ToolBases0 = new Infragistics.Win.UltraWinToolbars.ToolBase[2];
			ToolBases0[0] = buttonToolInsertDocs;
			ToolBases0[1] = buttonToolForInfo;
			NonInheritedTools0.AddRange(ToolBases0);
			ultraToolbar1.Text = global::A.W.A(56270);
			Infragistics.Win.UltraWinToolbars.ToolbarsCollection ToolbarsCollection0 = this.toolbarsManager.Toolbars;
			Infragistics.Win.UltraWinToolbars.UltraToolbar[] UltraToolbars0 = new Infragistics.Win.UltraWinToolbars.UltraToolbar[1];
			UltraToolbars0[0] = ultraToolbar1;
			ToolbarsCollection0.AddRange(UltraToolbars0);
			this.toolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			this.toolbarsManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			this.toolbarsManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			appearance1.Image = global::A.B.New32;
			buttonToolHelpGoESHere.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
			appearance2.Image = global::A.B.New16;
			buttonToolHelpGoESHere.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
			buttonToolHelpGoESHere.SharedPropsInternal.Caption = global::A.W.A(56320);
			appearance3.Image = global::A.B.Open32;
			buttonTool1.SharedPropsInternal.AppearancesLarge.Appearance = appearance3;
			appearance4.Image = global::A.B.Open16;
			buttonTool1.SharedPropsInternal.AppearancesSmall.Appearance = appearance4;
			buttonTool1.SharedPropsInternal.Caption = global::A.W.A(56283);
			Infragistics.Win.UltraWinToolbars.RootToolsCollection RootTools0 = this.toolbarsManager.Tools;
			Infragistics.Win.UltraWinToolbars.ToolBase[] RootTools1 = new Infragistics.Win.UltraWinToolbars.ToolBase[2];
			RootTools1[0] = buttonToolHelpGoESHere;
			RootTools1[1] = buttonTool1;
			RootTools0.AddRange(RootTools1);
			this.toolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.toolbarsManager_ToolClick);
			// 
			// panelForFormInfo
			// 
			this.panelForFormInfo.Controls.Add(this.ultraGridForFormInfo);
			this.panelForFormInfo.Cursor = System.Windows.Forms.Cursors.Default;
			this.panelForFormInfo.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelForFormInfo.Location = new System.Drawing.Point(0, 27);
			this.panelForFormInfo.Name = global::A.W.A(56355);
			this.panelForFormInfo.Size = new System.Drawing.Size(656, 274);
			this.panelForFormInfo.TabIndex = 0;
			// 
			// _FormInfo_Toolbars_Dock_Area_Left
			// 
			this._FormInfo_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._FormInfo_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
			this._FormInfo_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._FormInfo_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
			this._FormInfo_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 27);
			this._FormInfo_Toolbars_Dock_Area_Left.Name = global::A.W.A(56394);
			this._FormInfo_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 274);
			this._FormInfo_Toolbars_Dock_Area_Left.ToolbarsManager = this.toolbarsManager;
			// 
			// _FormInfo_Toolbars_Dock_Area_Right
			// 
			this._FormInfo_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._FormInfo_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
			this._FormInfo_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._FormInfo_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
			this._FormInfo_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(656, 27);
			this._FormInfo_Toolbars_Dock_Area_Right.Name = global::A.W.A(56461);
			this._FormInfo_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 274);
			this._FormInfo_Toolbars_Dock_Area_Right.ToolbarsManager = this.toolbarsManager;
			// 
			// _FormInfo_Toolbars_Dock_Area_Top
			// 
			this._FormInfo_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._FormInfo_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
			this._FormInfo_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._FormInfo_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
			this._FormInfo_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
			this._FormInfo_Toolbars_Dock_Area_Top.Name = global::A.W.A(56530);
			this._FormInfo_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(656, 27);
			this._FormInfo_Toolbars_Dock_Area_Top.ToolbarsManager = this.toolbarsManager;
			// 
			// _FormInfo_Toolbars_Dock_Area_Bottom
			// 
			this._FormInfo_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._FormInfo_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
			this._FormInfo_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._FormInfo_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._FormInfo_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 301);
			this._FormInfo_Toolbars_Dock_Area_Bottom.Name = global::A.W.A(56595);
			this._FormInfo_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(656, 0);
			this._FormInfo_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.toolbarsManager;
			// 
			// openFileDialog1
			// 
			this.openFileDialog1.Multiselect = true;

            this.AllowDrop = true;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(656, 301);
            this.Controls.Add(this.panelForFormInfo);
            this.Controls.Add(this._FormInfo_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._FormInfo_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._FormInfo_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._FormInfo_Toolbars_Dock_Area_Top);
            this.helpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.Name = global::A.W.A(56666);
            this.helpProvider.SetShowHelp(this, true);
            this.ShowInTaskbar = false;
            this.Text = global::A.W.A(4777);
            this.Closing += new System.ComponentModel.CancelEventHandler(this.DocsForm_Closing);
            this.Load += new System.EventHandler(this.DocsForm_Load);
            this.DragDrop += new System.Windows.Forms.DragEventHandler(this.DocsForm_DragDrop);
            this.DragEnter += new System.Windows.Forms.DragEventHandler(this.DocsForm_DragEnter);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGridForFormInfo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).EndInit();
            this.panelForFormInfo.ResumeLayout(false);
            this.ResumeLayout(false);
		}
		#endregion

		private void DocsForm_Load(object eventSender, System.EventArgs eventArgs)
		{
			helpProvider.HelpNamespace = Util.BaseHelpUrl + global::A.W.A(56683);
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
			// The form stays hidden while customization, menu localization and grid setup run, and
			// is shown again at the end, so it does not appear half-built.
			this.Visible = false;
			this.Icon = global::A.B.Documents16icon;

			//form init business
            Util.LoadFormCustomization(global::A.W.A(56666), this, toolbarsManager, false);
            Util.LocalizeHelperInsertMenu(toolbarsManager, this);
          	// Init binds AD and reads the owner fields, so the property setters must already have
          	// been called when Load fires.
          	Init();

			Util.Localize(this);
			this.Visible = true;
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
		}

		private void DocsForm_Closing(System.Object eventSender, System.ComponentModel.CancelEventArgs eventArgs)
		{
            // Commits any cell still being edited into the bound collection, so the saved layout
            // and the data agree when the form closes.
            ultraGridForFormInfo.UpdateData();
      
			//save grid layout
          	Util.SaveGridLayout(global::A.W.A(56710), "", "", ultraGridForFormInfo);
            //save form size/state,  toolbar positions
            Util.SaveFormCustomization(global::A.W.A(56666), this, toolbarsManager, false);
		}

        /// <summary>
        /// Owner state filled by the setters below: AD is the collection the grid binds to, and the
        /// other three are passed unchanged to every AD.Add call in this form.
        /// </summary>
        GARRATO.GarroNex.BLL.AssignedDocs AD;
        GARRATO.GarroNex.BLL.RootObjectTypes RootType;
        GARRATO.GarroNex.BLL.RootObjectTypes ExRootType;
        Guid OID;

        /// <summary>
        /// Setter-only. With the three setters that follow, it must be assigned before the form is
        /// shown, since nothing here checks for an unset value.
        /// </summary>
        public GARRATO.GarroNex.BLL.AssignedDocs DocsToEdit
        {
            set { AD = value; }
        }
        public GARRATO.GarroNex.BLL.RootObjectTypes RootObjectType
        {
            set { RootType = value; }
        }

        public GARRATO.GarroNex.BLL.RootObjectTypes ExactObjectType
        {
            set { ExRootType = value; }
        }

        public Guid RootObjectID
        {
            set { OID = value; }
        }
        
		private void Init()
		{
			// Binding comes first so that band 0 and its columns exist for the localization, the
			// layout fetch and the column settings below.
			ultraGridForFormInfo.DataSource = AD;

			Util.GridPreLocalize(global::A.W.A(56735), ultraGridForFormInfo.DisplayLayout.Bands[0]);
		
			// The saved layout is applied first. The visibility settings that follow override
			// whatever it stored, so exactly four columns end up visible.
			Util.FetchGridLayout(global::A.W.A(56710), "", ultraGridForFormInfo);

            //hide all columns, then show the ones used
            foreach (UltraGridColumn col in ultraGridForFormInfo.DisplayLayout.Bands[0].Columns)
                col.Hidden = true;

            ultraGridForFormInfo.DisplayLayout.Bands[0].Columns[global::A.W.A(56758)].Hidden = false;
            ultraGridForFormInfo.DisplayLayout.Bands[0].Columns[global::A.W.A(37964)].Hidden = false;
            ultraGridForFormInfo.DisplayLayout.Bands[0].Columns[global::A.W.A(9829)].Hidden = false;
            ultraGridForFormInfo.DisplayLayout.Bands[0].Columns[global::A.W.A(9844)].Hidden = false;

            // Clears any column-wide image, so the icon column shows only the per-cell images that
            // row_AddIcon sets.
            ultraGridForFormInfo.DisplayLayout.Bands[0].Columns[global::A.W.A(37964)].CellAppearance.Image = null;
            // Sorting on this column goes through Util.AYStringToDateComparer instead of the
            // grid's default comparison of the cell values.
            ultraGridForFormInfo.DisplayLayout.Bands[0].Columns[global::A.W.A(9829)].SortComparer = new Util.AYStringToDateComparer();

            // Drop-down list for one column, built from UserPickList.GetList(false): each item
            // stores the info ID as its value and shows the Name, and the list is sorted
            // ascending.
            Infragistics.Win.ValueList list = new Infragistics.Win.ValueList();
            GARRATO.GarroNex.BLL.UserPickList uplist = GARRATO.GarroNex.BLL.UserPickList.GetList(false);

            foreach (GARRATO.GarroNex.BLL.UserPickList.UserPickListInfo info in uplist)
            {
                list.ValueListItems.Add(info.ID, info.Name);
            }
            list.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;

            ultraGridForFormInfo.DisplayLayout.Bands[0].Columns[global::A.W.A(9844)].ValueList = list;
            // DropDownValidate requires the entered value to match an item in the list.
            // ActivateOnly on this column and the next lets their cells take focus but not be
            // edited in place.
            ultraGridForFormInfo.DisplayLayout.Bands[0].Columns[global::A.W.A(9844)].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            ultraGridForFormInfo.DisplayLayout.Bands[0].Columns[global::A.W.A(9844)].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            ultraGridForFormInfo.DisplayLayout.Bands[0].Columns[global::A.W.A(9844)].CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridForFormInfo.DisplayLayout.Bands[0].Columns[global::A.W.A(9829)].CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridForFormInfo.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            // The fixed add row on top triggers BeforeRowInsert, which creates the entry through
            // AD instead of letting the grid add it.
            ultraGridForFormInfo.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;
            
			Util.SetTextColumnsNullable(ultraGridForFormInfo);

            // Captions are set after the layout fetch and column setup, so these localized texts
            // replace any caption the saved layout carried.
            ultraGridForFormInfo.DisplayLayout.Bands[0].Columns[global::A.W.A(9844)].Header.Caption = Util._ControlText.GetLocalizedText(global::A.W.A(9859));
            ultraGridForFormInfo.DisplayLayout.Bands[0].Columns[global::A.W.A(9829)].Header.Caption = Util._ControlText.GetLocalizedText(global::A.W.A(9900));

		}

		private void DocsForm_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
            // Dropped items go through Util.DragDrop with the same owner values that AD.Add
            // receives elsewhere in this form.
            Util.DragDrop(e, AD, RootType, OID, ExRootType);
        }

        private void DocsForm_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
        {
            Util.DragEnter(e);
        }

		private void toolbarsManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{

			string tool = e.Tool.Key;

			// File-add tool: each file picked in the multi-select dialog becomes one new entry.
			if (tool == global::A.W.A(56320))
			{
                System.Windows.Forms.DialogResult result = openFileDialog1.ShowDialog();

                if (result == DialogResult.OK)
                {

                    string[] files = openFileDialog1.FileNames;

                    if (files != null)
                    {
                        foreach (string file in files)
                        {
                            // For a picked file C:\docs\plan.txt, the new entry gets Description
                            // "plan.txt" and URL "C:\docs\plan.txt".
                            GARRATO.GarroNex.BLL.AssignedDoc newAD = AD.Add(RootType, OID, ExRootType);
                            newAD.Description = System.IO.Path.GetFileName(file);
                            newAD.URL = file;
                        }
                    }                      
                }

                // Sweeps every row and fills the icon only where the cell still has no image,
                // leaving icons that are already set untouched.
                foreach (UltraGridRow row in ultraGridForFormInfo.Rows)
                {
                    if (row.Cells[global::A.W.A(37964)].Appearance.Image == null)
                        row_AddIcon(row);
                }
			}
			else if (tool == global::A.W.A(56283))
			{
                // Opens nothing when no row is active or the active row's path cell is null.
                if (ultraGridForFormInfo.ActiveRow != null && ultraGridForFormInfo.ActiveRow.Cells[global::A.W.A(56758)].Value != null)
                {
                    Util.OpenDocumentURL(ultraGridForFormInfo.ActiveRow.Cells[global::A.W.A(56758)].Value.ToString());
                }
			}
		}

        private void ultraGridForFormInfo_BeforeRowInsert(object sender, Infragistics.Win.UltraWinGrid.BeforeRowInsertEventArgs e)
        {
            // The entry is added to the bound collection and the grid's own insert is cancelled,
            // so the row the user sees is the one AD created with the owner values.
            GARRATO.GarroNex.BLL.AssignedDoc nextDoc = AD.Add(RootType, OID, ExRootType);
            e.Cancel = true;
        }

        private void ultraGridForFormInfo_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            row_AddIcon(e.Row);
        }

        private void row_AddIcon(UltraGridRow row)
        {
            string sExt = "";
            string sFile = "";

            // Rows with a null or empty path get no icon and keep whatever image the cell already
            // has.
            if (row.Cells[global::A.W.A(56758)].Value == null || row.Cells[global::A.W.A(56758)].Value.ToString() == "")
                return;

            sFile = row.Cells[global::A.W.A(56758)].Value.ToString();

            // The path is lower-cased before each prefix test. The first two prefixes get a fixed
            // extension string, the third gets the memo image and stops, and any other path uses
            // its own extension, so "...\plan.pdf" yields ".pdf".
            if (sFile.ToLower().StartsWith(global::A.W.A(56765)) || sFile.ToLower().StartsWith(global::A.W.A(56774)))
            {
                sExt = global::A.W.A(56781);
            }
            else if (sFile.ToLower().StartsWith(global::A.W.A(56790)))
            {
                row.Cells[global::A.W.A(37964)].Appearance.Image = global::A.B.Memo16;
                return;
            }
            else
            {
                sExt = System.IO.Path.GetExtension(row.Cells[global::A.W.A(56758)].Value.ToString());
            }

			System.Drawing.Icon icon = null;
			
			// When the extension ends with this suffix, the icon is read from the file itself at
			// index 0; otherwise it is looked up by extension alone.
			if (sExt.ToLower().EndsWith(global::A.W.A(56803)))
			{
				icon = Util.IconHandler.IconFromFile(sFile, Util.IconSize.Small, 0);
			}
			else
			{
                icon = Util.IconHandler.IconFromExtension(sExt, Util.IconSize.Small);
			}

            // A lookup that returns no icon leaves the cell's image unchanged, so the next
            // file-add sweep tries again.
            if (icon != null)
                row.Cells[global::A.W.A(37964)].Appearance.Image = icon.ToBitmap();

        }
	}
}
