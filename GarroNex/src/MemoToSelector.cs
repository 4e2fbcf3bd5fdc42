/*
 * A dialog that shows a caller-supplied DataTable of possible recipients in a read-only grid and
 * lets the user pick rows. The table must be assigned through SelectedRecipients before the form
 * loads. Load binds it, applies the saved layout, hides the key and flag columns and preselects
 * rows whose flag is true. The toolbar's two tools set DialogResult and close the form. On
 * closing, OK writes the grid selection back into the flag column, and the layout and toolbar
 * settings are saved whichever way the dialog ended.
 */
using Microsoft.VisualBasic;
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
namespace GarroNex
{
	///<summary>
	///Form to select reipients for new memos
	///</summary>
	///<remarks>
	///</remarks>
	public class MemoToSelector : System.Windows.Forms.Form
	{

		#region Windows Form Designer generated code

		/// <summary>
		/// Only builds the controls; no data is bound until Load runs.
		/// </summary>
		public MemoToSelector() : base()
		{

			//This call is required by the Windows Form Designer.
			InitializeComponent();
		}

		//Form overrides dispose to clean up the component list.
		protected override void Dispose(bool disposing)
		{
			// disposing is true only for an explicit Dispose call, and components owns the
			// toolbars manager, so it is released with the form.
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;
        private UltraToolbarsManager ultraToolbarsManager1;
        private Panel ultraGridPanel;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _MemoToSelector_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _MemoToSelector_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _MemoToSelector_Toolbars_Dock_Area_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _MemoToSelector_Toolbars_Dock_Area_Bottom;
        /// <summary>
        /// Single-band and read-only; clicking a cell selects the whole row, and the selected rows
        /// are the user's choice of recipients.
        /// </summary>
        private UltraGrid UltraGrid1;
		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar _frmMDI_Toolbars_Dock_Area_Left_Toolbar0 = new Infragistics.Win.UltraWinToolbars.UltraToolbar(global::A.W.A(100260));
            Infragistics.Win.UltraWinToolbars.ButtonTool _frmListEditor_Toolbars_Dock_Area_Left_Toolbar0_Tool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1523));
            Infragistics.Win.UltraWinToolbars.ButtonTool _frmListEditor_Toolbars_Dock_Area_Left_Toolbar0_Tool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1556));
            Infragistics.Win.UltraWinToolbars.ButtonTool _frmListEditor_Toolbars_Dock_Area_Left_Toolbar0_Tool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1556));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool _frmListEditor_Toolbars_Dock_Area_Left_Toolbar0_Tool = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1523));
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.ultraGridPanel = new System.Windows.Forms.Panel();
            this.UltraGrid1 = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this._MemoToSelector_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._MemoToSelector_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._MemoToSelector_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._MemoToSelector_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            this.ultraGridPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.UltraGrid1)).BeginInit();
            this.SuspendLayout();
            //
            //ultraToolbarsManager1
            //
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.ultraToolbarsManager1.ShowFullMenusDelay = 500;
            _frmMDI_Toolbars_Dock_Area_Left_Toolbar0.DockedColumn = 0;
            _frmMDI_Toolbars_Dock_Area_Left_Toolbar0.DockedRow = 0;
            _frmMDI_Toolbars_Dock_Area_Left_Toolbar0.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] { _frmListEditor_Toolbars_Dock_Area_Left_Toolbar0_Tool5, _frmListEditor_Toolbars_Dock_Area_Left_Toolbar0_Tool6 });
            _frmMDI_Toolbars_Dock_Area_Left_Toolbar0.Text = global::A.W.A(100287);
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] { _frmMDI_Toolbars_Dock_Area_Left_Toolbar0 });
            this.ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.ultraToolbarsManager1.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.ultraToolbarsManager1.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            appearance1.Image = global::A.B.Cancel32;
            _frmListEditor_Toolbars_Dock_Area_Left_Toolbar0_Tool2.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
            appearance2.Image = global::A.B.Cancel16;
            _frmListEditor_Toolbars_Dock_Area_Left_Toolbar0_Tool2.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
            _frmListEditor_Toolbars_Dock_Area_Left_Toolbar0_Tool2.SharedPropsInternal.Caption = global::A.W.A(1556);
            appearance3.Image = global::A.B.OK32;
            _frmListEditor_Toolbars_Dock_Area_Left_Toolbar0_Tool.SharedPropsInternal.AppearancesLarge.Appearance = appearance3;
            appearance4.Image = global::A.B.OK16;
            _frmListEditor_Toolbars_Dock_Area_Left_Toolbar0_Tool.SharedPropsInternal.AppearancesSmall.Appearance = appearance4;
            _frmListEditor_Toolbars_Dock_Area_Left_Toolbar0_Tool.SharedPropsInternal.Caption = global::A.W.A(1523);
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] { _frmListEditor_Toolbars_Dock_Area_Left_Toolbar0_Tool2, _frmListEditor_Toolbars_Dock_Area_Left_Toolbar0_Tool });
            this.ultraToolbarsManager1.UseLargeImagesOnToolbar = true;
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager1_ToolClick_1);
            //
            //ultraGridPanel
            //
            this.ultraGridPanel.Controls.Add(this.UltraGrid1);
            this.ultraGridPanel.Cursor = System.Windows.Forms.Cursors.Default;
            this.ultraGridPanel.Dock = DockStyle.Fill;
            this.ultraGridPanel.Location = new System.Drawing.Point(0, 43);
            this.ultraGridPanel.Name = global::A.W.A(100330);
            this.ultraGridPanel.Size = new System.Drawing.Size(504, 146);
            this.ultraGridPanel.TabIndex = 0;
            //
            //UltraGrid1
            //
            this.UltraGrid1.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn;
            this.UltraGrid1.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.UltraGrid1.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.UltraGrid1.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.UltraGrid1.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            this.UltraGrid1.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand;
            this.UltraGrid1.DisplayLayout.Override.ColumnSizingArea = Infragistics.Win.UltraWinGrid.ColumnSizingArea.EntireColumn;
            this.UltraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.UltraGrid1.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.UltraGrid1.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.UltraGrid1.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.UltraGrid1.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.UltraGrid1.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextControl;
            this.UltraGrid1.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.UltraGrid1.Dock = DockStyle.Fill;
            this.UltraGrid1.Font = new System.Drawing.Font(global::A.W.A(12177), 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
            this.UltraGrid1.Location = new System.Drawing.Point(0, 0);
            this.UltraGrid1.Name = global::A.W.A(9303);
            this.UltraGrid1.Size = new System.Drawing.Size(504, 146);
            this.UltraGrid1.TabIndex = 0;
            //
            //_MemoToSelector_Toolbars_Dock_Area_Left
            //
            this._MemoToSelector_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._MemoToSelector_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._MemoToSelector_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._MemoToSelector_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._MemoToSelector_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 43);
            this._MemoToSelector_Toolbars_Dock_Area_Left.Name = global::A.W.A(100381);
            this._MemoToSelector_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 146);
            this._MemoToSelector_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarsManager1;
            //
            //_MemoToSelector_Toolbars_Dock_Area_Right
            //
            this._MemoToSelector_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._MemoToSelector_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._MemoToSelector_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._MemoToSelector_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._MemoToSelector_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(504, 43);
            this._MemoToSelector_Toolbars_Dock_Area_Right.Name = global::A.W.A(100460);
            this._MemoToSelector_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 146);
            this._MemoToSelector_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarsManager1;
            //
            //_MemoToSelector_Toolbars_Dock_Area_Top
            //
            this._MemoToSelector_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._MemoToSelector_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._MemoToSelector_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._MemoToSelector_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._MemoToSelector_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._MemoToSelector_Toolbars_Dock_Area_Top.Name = global::A.W.A(100541);
            this._MemoToSelector_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(504, 43);
            this._MemoToSelector_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarsManager1;
            //
            //_MemoToSelector_Toolbars_Dock_Area_Bottom
            //
            this._MemoToSelector_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._MemoToSelector_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._MemoToSelector_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._MemoToSelector_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._MemoToSelector_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 189);
            this._MemoToSelector_Toolbars_Dock_Area_Bottom.Name = global::A.W.A(100618);
            this._MemoToSelector_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(504, 0);
            this._MemoToSelector_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.ultraToolbarsManager1;
            //
            //MemoToSelector
            //
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(504, 189);
            this.Controls.Add(this.ultraGridPanel);
            this.Controls.Add(this._MemoToSelector_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._MemoToSelector_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._MemoToSelector_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._MemoToSelector_Toolbars_Dock_Area_Top);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = global::A.W.A(100701);
            this.ShowInTaskbar = false;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.MemoToSelector_Closing_1);
			this.Load += this.MemoToSelector_1_CreateEventHandler;
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            this.ultraGridPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.UltraGrid1)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion

        ///<summary>
        ///Gets or sets the table of possible memo recipients and their selection state
        ///</summary>
        ///<remarks>
        ///</remarks>
        public DataTable SelectedRecipients
        {
            // Returns the same table object the caller assigned, so flag changes made on OK are
            // visible to the caller through its own reference.
            get
            {
                return _recs;
            }
            // The grid is bound only in Load, so assigning a new table after the form has loaded
            // does not rebind it.
            set
            {
                _recs = value;
            }
        }
        /// <summary>
        /// This must be set before the form loads, because Load binds it to the grid and reads its
        /// rows.
        /// </summary>
        private DataTable _recs;

        

        private void MemoToSelector_1_CreateEventHandler(object sender, System.EventArgs e)
        {
            Icon = global::A.B.User16icon;
            this.UltraGrid1.DataSource = _recs;
            Util.FetchGridLayout(global::A.W.A(100701), "", this.UltraGrid1);
            // These columns are hidden after the saved layout is fetched, so a stored layout
            // cannot make the key and flag columns visible again.
            this.UltraGrid1.DisplayLayout.Bands[0].Columns[global::A.W.A(99602)].Hidden = true;
            this.UltraGrid1.DisplayLayout.Bands[0].Columns[global::A.W.A(99585)].Hidden = true;
            this.UltraGrid1.DisplayLayout.Bands[0].ColHeadersVisible = true;
            // Along with the key and flag columns, the bound table must also contain these three
            // captioned columns, because each is looked up by key in the band.
            this.UltraGrid1.DisplayLayout.Bands[0].Columns[global::A.W.A(99625)].Header.Caption = Util._ControlText.GetLocalizedText(global::A.W.A(100730));
            this.UltraGrid1.DisplayLayout.Bands[0].Columns[global::A.W.A(99644)].Header.Caption = Util._ControlText.GetLocalizedText(global::A.W.A(100743));
            this.UltraGrid1.DisplayLayout.Bands[0].Columns[global::A.W.A(99671)].Header.Caption = Util._ControlText.GetLocalizedText(global::A.W.A(100782));

            Util.Localize(this);
            // Rows are matched against grid rows, so this must run after the DataSource is bound
            // and the saved layout applied; earlier, the grid has no rows to select.
            FetchSelected();

            // Customization is loaded after Localize, so saved toolbar settings are applied on top
            // of the localized captions.
            Util.LoadFormCustomization(global::A.W.A(100701), this, ultraToolbarsManager1, false);

            Application.Idle += Idle_1_CreateEventHandler;
        }
        private void MemoToSelector_Closing_1(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Application.Idle is a static event, so the handler is removed here; otherwise the
            // form stays referenced after closing.
            Application.Idle -= Idle_1_CreateEventHandler;
            // This runs only when OK ended the dialog, so Cancel or closing the window leaves
            // the table as it was.
            if (DialogResult == DialogResult.OK)
            {
                PushSelected();
            }

            // Layout and customization are saved even after Cancel, so column sizing or sort
            // changes persist either way.
            Util.SaveGridLayout(global::A.W.A(100701), "", "", this.UltraGrid1);
            Util.SaveFormCustomization(global::A.W.A(100701), this, ultraToolbarsManager1, false);
        }

        /// <summary>
        /// Preselects grid rows whose table row is flagged. This is a nested scan, so the cost is
        /// table rows times grid rows.
        /// </summary>
        private void FetchSelected()
        {
            DataRow dr;
            UltraGridRow g;
            // An empty table leaves nothing preselected.
            foreach (DataRow tempLoopVar_dr in _recs.Rows)
            {
                dr = tempLoopVar_dr;
                // The flag is unboxed directly, so a DBNull value here throws
                // InvalidCastException. Only flagged rows are looked up in the grid.
                if ((bool)dr[global::A.W.A(99585)])
                {
                    // Rows are matched by key rather than by position, so the grid's sort order
                    // does not affect which row is selected.
                    foreach (UltraGridRow tempLoopVar_g in this.UltraGrid1.Rows)
                    {
                        g = tempLoopVar_g;
                        // Guids compare by value; only the first grid row with a matching key is
                        // selected.
                        if ((System.Guid)g.Cells[global::A.W.A(99602)].Value == (System.Guid)dr[global::A.W.A(99602)])
                        {
                            g.Selected = true;
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Writes the grid selection back into the flag column of the shared table, which the
        /// caller owns.
        /// </summary>
        private void PushSelected()
        {
            //Defaults all to not send - slight overhead but who cares
            UltraGridRow g;
            DataRow dr;
            // Every flag is cleared first so that deselected rows end up false. Only rows that are
            // still selected are set back to true.
            foreach (DataRow tempLoopVar_dr in _recs.Rows)
            {
                dr = tempLoopVar_dr;
                dr[global::A.W.A(99585)] = false;
            }
            // For example, with five table rows where the user leaves rows B and D selected, the
            // first loop sets all five flags to false, and this loop sets B and D back to true.
            foreach (UltraGridRow tempLoopVar_g in this.UltraGrid1.Rows)
            {
                g = tempLoopVar_g;
                if (g.Selected)
                {
                    // Matching by key keeps this correct after the user sorts the grid by clicking
                    // headers.
                    foreach (DataRow tempLoopVar_dr in _recs.Rows)
                    {
                        dr = tempLoopVar_dr;
                        // The first table row with the same key is flagged, then the inner scan
                        // stops.
                        if ((System.Guid)g.Cells[global::A.W.A(99602)].Value == (System.Guid)dr[global::A.W.A(99602)])
                        {
                            dr[global::A.W.A(99585)] = true;
                            break;
                        }
                    }
                }
            }
        }

        private void Idle_1_CreateEventHandler(object sender, System.EventArgs e)
        {
        }

        private void ultraToolbarsManager1_ToolClick_1(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            // Keys are compared with the same values the two tools were created with, and any
            // other key is ignored.
            string key = e.Tool.Key;
            if (key == global::A.W.A(1556))
            {
                // DialogResult is set before Close so the caller of ShowDialog sees which tool
                // ended the dialog.
                DialogResult = DialogResult.Cancel;
                // Close raises Closing, where the OK result triggers PushSelected and both the
                // layout and the customization are saved.
                Close();
            }
            else if (key == global::A.W.A(1523))
            {
                DialogResult = DialogResult.OK;
                Close();
            }
        }
}

}
