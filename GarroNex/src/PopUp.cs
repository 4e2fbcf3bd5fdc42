/*
 * Shows notification items from a NotifyPopUpList in an Infragistics grid and lets the user delete
 * or open them. The list given to the constructor is bound to the grid on Load. Load also
 * configures the columns and adds an unbound 24-pixel delete-button column. A cell-button click
 * either deletes the row's item by its hidden Oid or opens the record the cell points to. After
 * either action the list is fetched again and rebound. Space or Enter on a GridNameValueCellItem
 * cell also opens its record. Closing saves the layouts and only hides the window, so the instance
 * can be shown again.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using GARRATO.WinForm.Controls;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinToolbars;
using GARRATO.GarroNex.BLL;
namespace GarroNex
{
	public class PopUp : System.Windows.Forms.Form
	{
        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGridlist;
        private GARRATO.WinForm.Controls.GZDateTimePicker txtDelayUntil;

        private System.ComponentModel.Container components = null;
        /// <summary>
        /// Starts as the list passed in, but refreshList replaces it after any cell-button click.
        /// </summary>
        GARRATO.GarroNex.BLL.NotifyPopUpList _list;

		public PopUp(GARRATO.GarroNex.BLL.NotifyPopUpList PopList)
		{
            // Stored before InitializeComponent; the grid is bound to it only later, in
            // PopUp_Load.
            _list = PopList;
			InitializeComponent();
		}

		/// Clean up any resources being used.
		protected override void Dispose( bool disposing )
		{
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code

		/// Required method for Designer support - do not modify
		private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PopUp));
            this.ultraGridlist = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.txtDelayUntil = new GARRATO.WinForm.Controls.GZDateTimePicker();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGridlist)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDelayUntil)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraGridlist
            // 
            this.ultraGridlist.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.ultraGridlist.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGridlist.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            this.ultraGridlist.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this.ultraGridlist.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraGridlist.Location = new System.Drawing.Point(0, 0);
            this.ultraGridlist.Name = "ultraGridlist";
            this.ultraGridlist.Size = new System.Drawing.Size(756, 517);
            this.ultraGridlist.TabIndex = 0;
            this.ultraGridlist.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.ultraGridlist_ClickCellButton);
            this.ultraGridlist.KeyUp += new System.Windows.Forms.KeyEventHandler(this.ultraGridlist_KeyUp);
            // 
            // txtDelayUntil
            // 
            this.txtDelayUntil.GZEnabled = true;
            this.txtDelayUntil.GZReadOnly = false;
            this.txtDelayUntil.Location = new System.Drawing.Point(113, 88);
            this.txtDelayUntil.Name = "txtDelayUntil";
            this.txtDelayUntil.Size = new System.Drawing.Size(125, 24);
            this.txtDelayUntil.TabIndex = 153;
            this.txtDelayUntil.Visible = false;
            // 
            // PopUp
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(756, 517);
            this.Controls.Add(this.ultraGridlist);
            this.Controls.Add(this.txtDelayUntil);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimumSize = new System.Drawing.Size(768, 554);
            this.Name = "PopUp";
            this.Text = "Notify";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.PopUp_Closing);
            this.Load += new System.EventHandler(this.PopUp_Load);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGridlist)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDelayUntil)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion

		private void PopUp_Load(object sender, System.EventArgs e)
		{
            //设置网格数据源
            this.ultraGridlist.DataSource = _list;
            ///设置输出列信息
            Util.FetchGridLayout("PopUp", "", ultraGridlist);
            // These indexers expect the bound list to expose Oid, DueTime and Done columns; Oid is
            // hidden but still read by the delete handler.
            this.ultraGridlist.DisplayLayout.Bands[0].Columns["Oid"].Hidden = true;
            this.ultraGridlist.DisplayLayout.Bands[0].Columns["DueTime"].CellMultiLine = DefaultableBoolean.True;
            this.ultraGridlist.DisplayLayout.Bands[0].Columns["DueTime"].VertScrollBar = true;
            this.ultraGridlist.DisplayLayout.Bands[0].Columns["Done"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            // The column is added only when missing, so a restored layout that already holds it
            // keeps the existing column.
            if (!this.ultraGridlist.DisplayLayout.Bands[0].Columns.Exists("_DeleteButton"))
                this.ultraGridlist.DisplayLayout.Bands[0].Columns.Add("_DeleteButton", "");
            this.ultraGridlist.DisplayLayout.Bands[0].Columns["_DeleteButton"].Header.Caption = "";
            this.ultraGridlist.DisplayLayout.Bands[0].Columns["_DeleteButton"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;
            this.ultraGridlist.DisplayLayout.Bands[0].Columns["_DeleteButton"].CellButtonAppearance.Image = global::GarroNex.Properties.Resources.Delete16;
            this.ultraGridlist.DisplayLayout.Bands[0].Columns["_DeleteButton"].CellButtonAppearance.ImageHAlign = Infragistics.Win.HAlign.Center;
            this.ultraGridlist.DisplayLayout.Bands[0].Columns["_DeleteButton"].CellButtonAppearance.ImageVAlign = Infragistics.Win.VAlign.Middle;
            this.ultraGridlist.DisplayLayout.Bands[0].Columns["_DeleteButton"].Header.Appearance.Image = global::GarroNex.Properties.Resources.Delete16;
            this.ultraGridlist.DisplayLayout.Bands[0].Columns["_DeleteButton"].Header.Appearance.ImageHAlign = Infragistics.Win.HAlign.Center;
            // Equal Width, MinWidth and MaxWidth pin the column to the icon size, so auto-fit and
            // user resizing cannot change it.
            this.ultraGridlist.DisplayLayout.Bands[0].Columns["_DeleteButton"].Width = 24;
            this.ultraGridlist.DisplayLayout.Bands[0].Columns["_DeleteButton"].MinWidth = 24;
            this.ultraGridlist.DisplayLayout.Bands[0].Columns["_DeleteButton"].MaxWidth = 24;
            this.ultraGridlist.DisplayLayout.AutoFitStyle = AutoFitStyle.ExtendLastColumn;
            ///本地化
            Util.Localize(this);
            ///载入窗体定制信息
            Util.LoadFormCustomization("PopUp", this, null, false);
		}

		private void PopUp_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
            //保存网格定制信息
            Util.SaveGridLayout("PopUp", "", "", ultraGridlist);
            //保存窗体定制信息
            Util.SaveFormCustomization("PopUp", this, null, false);
            // Cancelling and hiding keeps the form and its grid alive, so a later Show reuses this
            // instance rather than building a new one.
            e.Cancel = true;
            this.Visible = false;
		}

        /// <summary>
        /// 设置数据源并显示记录条数在标题上
        /// </summary>
        private void Display()
        {
            this.ultraGridlist.DataSource = _list;
            // With three items in the fetched list, the title reads "Notify (3 items)".
            this.Text = "Notify (" + _list.Count + " items)";
        }
        /// <summary>
        /// 重新获取通知列表并显示
        /// </summary>
        private void refreshList()
        {
            // Replaces the shared field, so later deletes and edits work on the fresh list.
            _list = NotifyPopUpList.GetList();
            Display();
        }
        #region 所有事件处理
        private void ultraGridlist_ClickCellButton(object sender, CellEventArgs e)
        {
            // Any other button cell is treated as an edit, and its value is cast to
            // GridNameValueCellItem.
            if (e.Cell.Column.Key == "_DeleteButton")
            {
                Cursor.Current = Cursors.WaitCursor;
                NotifyPopUp.DeleteItem((Guid)e.Cell.Row.Cells["Oid"].Value);
            }
            else
                editNotify((GridNameValueCellItem)e.Cell.Value,e.Cell.Row.Index );
            // Runs after both branches, so the grid is rebound after edits as well as deletes.
            refreshList();
        }
        private void ultraGridlist_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Space || e.KeyCode == Keys.Enter)
            {
                UltraGridCell cell = ultraGridlist.ActiveCell;
                // The type is matched by its exact full name, so only that class opens an edit;
                // Handled stops the grid's own key handling for these keys.
                if(cell!=null && cell.Value!=null)
                    if (cell.Value.GetType().ToString() == "GARRATO.GarroNex.BLL.GridNameValueCellItem")
                    {
                        e.Handled = true;
                        editNotify((GridNameValueCellItem)cell.Value, cell.Row.Index);
                    }
            }
        }
        #endregion

        private void editNotify(GridNameValueCellItem v, int i)//编辑点击的notify的操作
        {
            // A null item or empty Guid means there is no record to open, so the method returns
            // without doing anything.
            if (v == null || v.Value == Guid.Empty)
                return;
            bool b=Util.EditRecord(v.RootObjectType, v.Value);
        }
       
    }
}
